' Keeps one planned inbound line of the WMSInPreItem table in memory and moves it to and from the
' database through the service object stored by SetService, which every load, save, delete and
' lookup uses. Property setters feed ChangeObjStatus, and SaveToDB reads the resulting status to
' choose between GetInsertSQL and GetUpdateSQL after SubChkQty and SubPrcProductionDate have
' normalised and derived the values. After each write or delete, ExecProcedure runs and
' SubCheckTotal asks WMSInPreMain and WMSFunMain to recalculate the plan and order totals.
' MakeToInItem copies a stored planned line into a new WMSInItem and writes the new key back as
' InItemID, while MakeDefFromMaterial fills fields from the MTMaterial master. Helper objects
' built inside these methods are given the same service before they are used.
Option Strict Off
Option Explicit On

Imports ADODB

Imports CalvoBex.SysConst
Imports RenveTor.FinConst
Imports CalvoBex.SysBaseCargo
Imports CalvoBex.DateTimeDeclare
''' <summary>
''' Business object for one row of WMSInPreItem. lObjStatus decides what SaveToDB does: New inserts,
''' Modified updates, Original writes nothing. Property setters mark the object Modified only when
''' the value actually changes.
''' </summary>
Public Class WMSInPreItem
    Inherits SysBaseCargo



    ''' <summary>
    ''' Besides the ObjStatus setter, only ClearData, LoadFromDB, CopyFromDB, SaveToDB, Delete and
    ''' ChangeObjStatus write this field.
    ''' </summary>
    Dim lObjStatus As SysObjStatusConstants = SysObjStatusConstants.sysObjNewStatus
    ''' <summary>
    ''' Failure paths assign a fixed message and then append ErrorToString(). MakeToInItem instead
    ''' copies the inbound line's own message over it.
    ''' </summary>
    Dim strErrorMsg As String = ""
    ''' <summary>
    ''' Database key of the row, and -1 while nothing is stored. SaveToDB fills it from
    ''' DB_GetInsertID, and GetUpdateSQL uses it as the WHERE key, as do LoadFromDB, CopyFromDB and
    ''' Delete when they get no key.
    ''' </summary>
    Dim lInPreItemID As Integer
    ''' <summary>
    ''' Key of the plan header whose totals are recalculated after each save and delete of this
    ''' line.
    ''' </summary>
    Dim lInPreMainID As Integer
    ''' <summary>
    ''' Line type, 0 after ClearData. MakeToInItem does not carry it to the inbound line.
    ''' </summary>
    Dim lInPreItemType As Integer
    ''' <summary>
    ''' Planned quantity. It multiplies price, unit weight and unit volume into amount, TolWt and
    ''' TolVol in SubChkQty and MakeDefFromMaterial, and it becomes both inbound quantities in
    ''' MakeToInItem.
    ''' </summary>
    Dim cInPreItemQty As Decimal
    Dim cInPreItemPri As Decimal
    ''' <summary>
    ''' Usually derived rather than entered: SubChkQty and MakeDefFromMaterial set it to price ×
    ''' quantity, and MakeToInItem recomputes it for the inbound line.
    ''' </summary>
    Dim cInPreItemAmount As Decimal
    Dim strInPreItemCargoNo As String
    Dim strInPreItemCargoName As String
    Dim strInPreItemCargoModel As String
    Dim strInPreItemDesc As String
    Dim strInPreItemNote As String
    ''' <summary>
    ''' Line status, 0 after ClearData. MakeToInItem copies it unchanged to the inbound line's
    ''' status.
    ''' </summary>
    Dim lInPreItemStatus As Integer
    Dim lHBillID As Integer
    Dim lOrderBillID As Integer
    ''' <summary>
    ''' Length, width and height give the unit volume as L × W × H / 1000000 whenever all three are
    ''' positive.
    ''' </summary>
    Dim cInPreItemLength As Decimal
    Dim cInPreItemWidth As Decimal
    Dim cInPreItemHeight As Decimal
    ''' <summary>
    ''' Unit volume. It is replaced by the dimension product when all three dimensions are positive,
    ''' and otherwise the stored or copied value stays.
    ''' </summary>
    Dim cInPreItemVolumn As Decimal
    ''' <summary>
    ''' Net weight is stored and copied but never multiplied by quantity. Only InPreItemWeight feeds
    ''' TolWt.
    ''' </summary>
    Dim cInPreItemNetWt As Decimal
    Dim cInPreItemWeight As Decimal
    ''' <summary>
    ''' Line totals: unit weight or unit volume times quantity.
    ''' </summary>
    Dim cInPreItemTolWt As Decimal
    Dim cInPreItemTolVol As Decimal
    ''' <summary>
    ''' Package key, -1 by default, copied to the inbound line's InPackageID by MakeToInItem.
    ''' </summary>
    Dim lInPrePackageID As Integer
    Dim cInPrePackageQty As Decimal
    ''' <summary>
    ''' Key of the actual inbound line made from this planned line. MakeToInItem writes it after the
    ''' inbound line is created and checks it on the next call.
    ''' </summary>
    Dim lInItemID As Integer
    ''' <summary>
    ''' Quantity per package. MakeDefFromMaterial copies it from the package's MinCount, and
    ''' MakeToInItem passes it to SubCvtPcsToPkg.
    ''' </summary>
    Dim cInPreQtyPerPackage As Decimal
    Dim strInPreItemColor As String
    ''' <summary>
    ''' MakeDefFromMaterial matches this value against MaterialBarCode when no cargo number is set.
    ''' </summary>
    Dim strInPreItemCode As String
    Dim strInPreItemHSCode As String
    Dim strLocationNote As String
    ''' <summary>
    ''' Style and code numbers go into the delete log and, with the cargo number, into the
    ''' QtyMaxRest lookup in MakeBom.
    ''' </summary>
    Dim strInPreItemStyleNo As String
    Dim strInPreItemCodeNo As String
    Dim strInPreItemMatch1No As String
    Dim strInPreItemMatch2No As String
    Dim strInPreItemMatch3No As String
    Dim strInPreItemMatch4No As String
    Dim strInPreItemMatch5No As String
    Dim strInPreItemMatch6No As String
    Dim strInPreItemMatch7No As String
    Dim lInPreItemMatch1Type As Integer
    Dim lInPreItemMatch2Type As Integer
    ''' <summary>
    ''' Lock flag stored as an integer. This class only loads, saves and clears it.
    ''' </summary>
    Dim lPreItemLock As Integer
    ''' <summary>
    ''' ClearData sets this to Now(), so a new object carries the time it was cleared unless the
    ''' caller changes it.
    ''' </summary>
    Dim dtProductionDate As Date
    ''' <summary>
    ''' Filled from the package's PackageStyle by MakeDefFromMaterial.
    ''' </summary>
    Dim strPackageName As String
    Dim cInPrePCSPerPallet As Decimal
    ''' <summary>
    ''' The eight loading and delivery address fields are loaded, saved and cleared, but
    ''' MakeToInItem does not copy them to the inbound line.
    ''' </summary>
    Dim strWMSLoadingProvinceNo As String
    Dim strWMSLoadingCityNo As String
    Dim strWMSLoadingAreaNo As String
    Dim strWMSLoadingDestination As String
    Dim strWMSDeliveryProvinceNo As String
    Dim strWMSDeliveryCityNo As String
    Dim strWMSDeliveryAreaNo As String
    Dim strWMSDeliveryDestination As String
    ''' <summary>
    ''' Pick and delivery contact fields are also left behind by MakeToInItem.
    ''' </summary>
    Dim strInPreItemPickPersonNo As String
    Dim strInPreItemPickTel As String
    Dim strInPreItemDeliverPersonNo As String
    Dim strInPreItemDeliverTel As String
    Dim lInPreInstancyType As Integer
    ''' <summary>
    ''' Pick and delivery dates default to 1900-01-01 and are saved as that value when left unset.
    ''' Only the production date is filled in at save time.
    ''' </summary>
    Dim dtInPreItemPicDate As Date
    Dim dtInPreItemDeliverDate As Date
    Dim lGoType As Integer
    ''' <summary>
    ''' Ready and plan quantities are whole numbers here, while InPreItemQty is Decimal.
    ''' </summary>
    Dim lReadyItemQty As Integer
    Dim lInPreItemPlanQty As Integer
    Dim lReadyItemPkgQty As Integer
    ''' <summary>
    ''' Three outbound links, each -1 by default. This class only loads, saves and clears them.
    ''' </summary>
    Dim lInPreItemOut1ID As Integer
    Dim lInPreItemOut2ID As Integer
    Dim lInPreItemOut3ID As Integer
    ''' <summary>
    ''' Expiry date. ClearData leaves it at 1900-01-01, and SubPrcProductionDate uses it only when
    ''' it is later than 1910-01-01.
    ''' </summary>
    Dim dtExpiryDate As Date
    ''' <summary>
    ''' Express and process keys default to -1 and are not copied to the inbound line.
    ''' </summary>
    Dim lExpressID As Integer
    Dim lMTProcessID As Integer

    ''' <summary>
    ''' BOM key, -1 by default. MakeBom does its lookup only for a stored line whose BomID is above
    ''' zero.
    ''' </summary>
    Dim lBomID As Integer

    ''' <summary>
    ''' Starts as a blank New object with all defaults from ClearData.
    ''' </summary>
    Public Sub New()
        ' G_objService is not assigned here, so SetService has to run before any method that
        ' reaches the database.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' The service is kept only while it is connected. On False the previous service stays in
    ''' place, and the load, save and delete paths all use that service.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The test runs on the incoming service rather than on the one already held, so a
        ' disconnected service can never replace a connected one.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' 物件状态 -- Define Object Status
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Only assigns. Setting Original here makes SaveToDB skip any pending edits.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ' 取得错误讯息 -- Last Error Message
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Messages are appended, and nothing in this class resets the text, so it can hold
            ' several failures.
            ErrorMessage = strErrorMsg
        End Get
    End Property
    Public Property InPreItemID() As Integer
        Get
            InPreItemID = lInPreItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, changing the key does not mark the object modified.
            lInPreItemID = Value
        End Set
    End Property
    ''' <summary>
    ''' If the plan key is changed and the line is saved, totals are recalculated only for the new
    ''' key, because SubCheckTotal receives the current field value after the write.
    ''' </summary>
    Public Property InPreMainID() As Integer
        Get
            InPreMainID = lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Comparing first means setting the same value leaves the status unchanged. The
            ' setters below follow the same rule.
            If lInPreMainID <> Value Then
                lInPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting BomID does not run MakeBom. MakeBom reads the stored row, not this object.
    ''' </summary>
    Public Property BomID() As Integer
        Get
            BomID = lBomID
        End Get
        Set(ByVal Value As Integer)
            If lBomID <> Value Then
                lBomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemType() As Integer
        Get
            InPreItemType = lInPreItemType
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemType <> Value Then
                lInPreItemType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing the quantity leaves amount, TolWt and TolVol as they were until SubChkQty
    ''' recalculates them during SaveToDB.
    ''' </summary>
    Public Property InPreItemQty() As Decimal
        Get
            InPreItemQty = cInPreItemQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemQty <> Value Then
                cInPreItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPri() As Decimal
        Get
            InPreItemPri = cInPreItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemPri <> Value Then
                cInPreItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value set here lasts through a save only while price or quantity is not positive, since
    ''' SubChkQty otherwise replaces it.
    ''' </summary>
    Public Property InPreItemAmount() As Decimal
        Get
            InPreItemAmount = cInPreItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemAmount <> Value Then
                cInPreItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeDefFromMaterial and SubPrcProductionDate use the cargo number as the key to load
    ''' MTMaterial.
    ''' </summary>
    Public Property InPreItemCargoNo() As String
        Get
            InPreItemCargoNo = strInPreItemCargoNo
        End Get
        Set(ByVal Value As String)
            ' Visual Basic string comparison treats Nothing and an empty string as equal and,
            ' under the default binary compare, is case-sensitive. So swapping Nothing for an
            ' empty string does not mark the object modified, while a change of case does.
            If strInPreItemCargoNo <> Value Then
                strInPreItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCargoName() As String
        Get
            InPreItemCargoName = strInPreItemCargoName
        End Get
        Set(ByVal Value As String)
            If strInPreItemCargoName <> Value Then
                strInPreItemCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCargoModel() As String
        Get
            InPreItemCargoModel = strInPreItemCargoModel
        End Get
        Set(ByVal Value As String)
            If strInPreItemCargoModel <> Value Then
                strInPreItemCargoModel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDesc() As String
        Get
            InPreItemDesc = strInPreItemDesc
        End Get
        Set(ByVal Value As String)
            If strInPreItemDesc <> Value Then
                strInPreItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemNote() As String
        Get
            InPreItemNote = strInPreItemNote
        End Get
        Set(ByVal Value As String)
            If strInPreItemNote <> Value Then
                strInPreItemNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemStatus() As Integer
        Get
            InPreItemStatus = lInPreItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemStatus <> Value Then
                lInPreItemStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakeToInItem does not copy this value. The inbound line gets the HBillID passed to it.
    ''' </summary>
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
    ''' <summary>
    ''' Order key handed to SubCheckTotal, which recalculates the order's quantities through
    ''' WMSFunMain when the key is above zero.
    ''' </summary>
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
    Public Property InPreItemLength() As Decimal
        Get
            InPreItemLength = cInPreItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemLength <> Value Then
                cInPreItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemWidth() As Decimal
        Get
            InPreItemWidth = cInPreItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemWidth <> Value Then
                cInPreItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemHeight() As Decimal
        Get
            InPreItemHeight = cInPreItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemHeight <> Value Then
                cInPreItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value set here is kept through a save only if any dimension is zero or less. Otherwise
    ''' SubChkQty replaces it with the dimension product.
    ''' </summary>
    Public Property InPreItemVolumn() As Decimal
        Get
            InPreItemVolumn = cInPreItemVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemVolumn <> Value Then
                cInPreItemVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored and copied as given. Unlike InPreItemWeight, it takes part in no total.
    ''' </summary>
    Public Property InPreItemNetWt() As Decimal
        Get
            InPreItemNetWt = cInPreItemNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemNetWt <> Value Then
                cInPreItemNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unit weight. At save time it is multiplied by a positive quantity into TolWt, provided the
    ''' weight itself is positive.
    ''' </summary>
    Public Property InPreItemWeight() As Decimal
        Get
            InPreItemWeight = cInPreItemWeight
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemWeight <> Value Then
                cInPreItemWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemTolWt() As Decimal
        Get
            InPreItemTolWt = cInPreItemTolWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemTolWt <> Value Then
                cInPreItemTolWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemTolVol() As Decimal
        Get
            InPreItemTolVol = cInPreItemTolVol
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemTolVol <> Value Then
                cInPreItemTolVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Package key, copied to the inbound line's InPackageID.
    ''' </summary>
    Public Property InPrePackageID() As Integer
        Get
            InPrePackageID = lInPrePackageID
        End Get
        Set(ByVal Value As Integer)
            If lInPrePackageID <> Value Then
                lInPrePackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Package count. MakeToInItem copies it and then replaces the inbound copy with the result of
    ''' SubCvtPcsToPkg.
    ''' </summary>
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
    ''' <summary>
    ''' A positive value written here and saved makes MakeToInItem refuse this line afterwards.
    ''' </summary>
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
    ''' <summary>
    ''' Stored as 1 at save time when zero or negative.
    ''' </summary>
    Public Property InPreQtyPerPackage() As Decimal
        Get
            InPreQtyPerPackage = cInPreQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cInPreQtyPerPackage <> Value Then
                cInPreQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemColor() As String
        Get
            InPreItemColor = strInPreItemColor
        End Get
        Set(ByVal Value As String)
            If strInPreItemColor <> Value Then
                strInPreItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Barcode value used by MakeDefFromMaterial's first lookup.
    ''' </summary>
    Public Property InPreItemCode() As String
        Get
            InPreItemCode = strInPreItemCode
        End Get
        Set(ByVal Value As String)
            If strInPreItemCode <> Value Then
                strInPreItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemHSCode() As String
        Get
            InPreItemHSCode = strInPreItemHSCode
        End Get
        Set(ByVal Value As String)
            If strInPreItemHSCode <> Value Then
                strInPreItemHSCode = Value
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
    Public Property InPreItemStyleNo() As String
        Get
            InPreItemStyleNo = strInPreItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemStyleNo <> Value Then
                strInPreItemStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreItemLock() As Integer
        Get
            PreItemLock = lPreItemLock
        End Get
        Set(ByVal Value As Integer)
            If lPreItemLock <> Value Then
                lPreItemLock = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCodeNo() As String
        Get
            InPreItemCodeNo = strInPreItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemCodeNo <> Value Then
                strInPreItemCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates below 1910-01-01 set here are replaced at save time. Later dates are kept as given.
    ''' </summary>
    Public Property ProductionDate() As Date
        Get
            ProductionDate = dtProductionDate
        End Get
        Set(ByVal Value As Date)
            If dtProductionDate <> Value Then
                dtProductionDate = Value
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
    ''' <summary>
    ''' Pieces per pallet. Like quantity per package, it is stored as 1 when zero or negative.
    ''' </summary>
    Public Property InPrePCSPerPallet() As Decimal
        Get
            InPrePCSPerPallet = cInPrePCSPerPallet
        End Get
        Set(ByVal Value As Decimal)
            If cInPrePCSPerPallet <> Value Then
                cInPrePCSPerPallet = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Address and contact setters follow the same compare-then-mark rule. None of these values
    ''' reach the inbound line in MakeToInItem.
    ''' </summary>
    Public Property WMSLoadingProvinceNo() As String
        Get
            WMSLoadingProvinceNo = strWMSLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingProvinceNo <> Value Then
                strWMSLoadingProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingCityNo() As String
        Get
            WMSLoadingCityNo = strWMSLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingCityNo <> Value Then
                strWMSLoadingCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingAreaNo() As String
        Get
            WMSLoadingAreaNo = strWMSLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingAreaNo <> Value Then
                strWMSLoadingAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingDestination() As String
        Get
            WMSLoadingDestination = strWMSLoadingDestination
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingDestination <> Value Then
                strWMSLoadingDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryProvinceNo() As String
        Get
            WMSDeliveryProvinceNo = strWMSDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryProvinceNo <> Value Then
                strWMSDeliveryProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryCityNo() As String
        Get
            WMSDeliveryCityNo = strWMSDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryCityNo <> Value Then
                strWMSDeliveryCityNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryAreaNo() As String
        Get
            WMSDeliveryAreaNo = strWMSDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryAreaNo <> Value Then
                strWMSDeliveryAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryDestination() As String
        Get
            WMSDeliveryDestination = strWMSDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryDestination <> Value Then
                strWMSDeliveryDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPickPersonNo() As String
        Get
            InPreItemPickPersonNo = strInPreItemPickPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemPickPersonNo <> Value Then
                strInPreItemPickPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPickTel() As String
        Get
            InPreItemPickTel = strInPreItemPickTel
        End Get
        Set(ByVal Value As String)
            If strInPreItemPickTel <> Value Then
                strInPreItemPickTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverPersonNo() As String
        Get
            InPreItemDeliverPersonNo = strInPreItemDeliverPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemDeliverPersonNo <> Value Then
                strInPreItemDeliverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverTel() As String
        Get
            InPreItemDeliverTel = strInPreItemDeliverTel
        End Get
        Set(ByVal Value As String)
            If strInPreItemDeliverTel <> Value Then
                strInPreItemDeliverTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreInstancyType() As Integer
        Get
            InPreInstancyType = lInPreInstancyType
        End Get
        Set(ByVal Value As Integer)
            If lInPreInstancyType <> Value Then
                lInPreInstancyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date setters compare full date-and-time values, so a change of a single second marks the
    ''' object modified.
    ''' </summary>
    Public Property InPreItemPicDate() As Date
        Get
            InPreItemPicDate = dtInPreItemPicDate
        End Get
        Set(ByVal Value As Date)
            If dtInPreItemPicDate <> Value Then
                dtInPreItemPicDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverDate() As Date
        Get
            InPreItemDeliverDate = dtInPreItemDeliverDate
        End Get
        Set(ByVal Value As Date)
            If dtInPreItemDeliverDate <> Value Then
                dtInPreItemDeliverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GoType() As Integer
        Get
            GoType = lGoType
        End Get
        Set(ByVal Value As Integer)
            If lGoType <> Value Then
                lGoType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyItemQty() As Integer
        Get
            ReadyItemQty = lReadyItemQty
        End Get
        Set(ByVal Value As Integer)
            If lReadyItemQty <> Value Then
                lReadyItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPlanQty() As Integer
        Get
            InPreItemPlanQty = lInPreItemPlanQty
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemPlanQty <> Value Then
                lInPreItemPlanQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyItemPkgQty() As Integer
        Get
            ReadyItemPkgQty = lReadyItemPkgQty
        End Get
        Set(ByVal Value As Integer)
            If lReadyItemPkgQty <> Value Then
                lReadyItemPkgQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut1ID() As Integer
        Get
            InPreItemOut1ID = lInPreItemOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut1ID <> Value Then
                lInPreItemOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut2ID() As Integer
        Get
            InPreItemOut2ID = lInPreItemOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut2ID <> Value Then
                lInPreItemOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut3ID() As Integer
        Get
            InPreItemOut3ID = lInPreItemOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut3ID <> Value Then
                lInPreItemOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value after 1910-01-01 lets SubPrcProductionDate derive a blank production date from it
    ''' when the material can be loaded.
    ''' </summary>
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
    Public Property ExpressID() As Integer
        Get
            ExpressID = lExpressID
        End Get
        Set(ByVal Value As Integer)
            If lExpressID <> Value Then
                lExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MTProcessID() As Integer
        Get
            MTProcessID = lMTProcessID
        End Get
        Set(ByVal Value As Integer)
            If lMTProcessID <> Value Then
                lMTProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Match numbers 1 to 7 and match types 1 and 2 are copied one for one to the inbound line in
    ''' MakeToInItem.
    ''' </summary>
    Public Property InPreItemMatch1No() As String
        Get
            InPreItemMatch1No = strInPreItemMatch1No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch1No <> Value Then
                strInPreItemMatch1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2No() As String
        Get
            InPreItemMatch2No = strInPreItemMatch2No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch2No <> Value Then
                strInPreItemMatch2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch3No() As String
        Get
            InPreItemMatch3No = strInPreItemMatch3No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch3No <> Value Then
                strInPreItemMatch3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch4No() As String
        Get
            InPreItemMatch4No = strInPreItemMatch4No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch4No <> Value Then
                strInPreItemMatch4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch5No() As String
        Get
            InPreItemMatch5No = strInPreItemMatch5No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch5No <> Value Then
                strInPreItemMatch5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch6No() As String
        Get
            InPreItemMatch6No = strInPreItemMatch6No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch6No <> Value Then
                strInPreItemMatch6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch7No() As String
        Get
            InPreItemMatch7No = strInPreItemMatch7No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch7No <> Value Then
                strInPreItemMatch7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch1Type() As Integer
        Get
            InPreItemMatch1Type = lInPreItemMatch1Type
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemMatch1Type <> Value Then
                lInPreItemMatch1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2Type() As Integer
        Get
            InPreItemMatch2Type = lInPreItemMatch2Type
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemMatch2Type <> Value Then
                lInPreItemMatch2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key, or any negative key, the current InPreItemID is used. On a fresh object that is
    ''' -1, so the call returns False without touching the database. Every failure, including a
    ''' missing row, clears all fields through L1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on goes to L1 and clears the object.
        On Error GoTo L1
        ' Only negative keys fall back to the stored key. A key of 0 is sent to the database as an
        ' ordinary key.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            ' This early exit leaves the fields, status and message untouched, unlike the other
            ' failures, which pass through L1.
            Return False
        Else
            LoadFromDB = False
            If G_objService.DB_IsConnect() Then
                ' LoadDataFromDB returns False both when the row is not found, without a message,
                ' and after its own error, with one.
                If Not LoadDataFromDB(lKey) Then
                    GoTo L1
                End If
                ' Set here because LoadDataFromDB does not set the key.
                lInPreItemID = lKey
                LoadFromDB = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo L1
            End If
            ' Original is reached only on success. L1 leaves the status New through ClearData.
            lObjStatus = SysObjStatusConstants.sysObjOriginalStatus
        End If
        Exit Function
' Runtime errors land here as well, after fields may already be partly filled, which is why the
' data is cleared.
L1:
        ClearData()
        ' ErrorToString() turns the current Err.Number into its message text and appends it after
        ' any fixed message.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '数据库只读
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Turns a stored row into an unsaved copy. After it returns True, the key is -1 and the
        ' status is New, so the next SaveToDB inserts a new row with the same values.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            CopyFromDB = False ' 没有输入编号 -- No Input Code !
        ElseIf lKey = lInPreItemID And lObjStatus = SysObjStatusConstants.sysObjOriginalStatus Then
            lInPreItemID = -1
            lObjStatus = SysObjStatusConstants.sysObjNewStatus
            CopyFromDB = True
        Else
            ' A failed load clears this object through LoadFromDB's L1, so its earlier contents
            ' are gone as well.
            If LoadFromDB(lKey) = True Then
                lInPreItemID = -1
                lObjStatus = SysObjStatusConstants.sysObjNewStatus
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Only New and Modified objects reach the database. Both paths normalise and derive values
    ''' first, so the SQL carries the recalculated amount, weight, volume and dates. The follow-up
    ''' procedure and total recalculation run only after the write succeeded.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Errors here go to L2, which keeps the fields and status as they were at the moment of
        ' failure.
        On Error GoTo L2
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.sysObjNewStatus
                    ' These steps change the fields in memory as well, so the object keeps the
                    ' derived values after the save.
                    SubChkQty()
                    SubPrcProductionDate()
                    strSQL = GetInsertSQL()
                    ' The database supplies the new key. A value of zero or less counts as
                    ' failure, and lInPreItemID keeps that value.
                    lInPreItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' The status becomes Original before the follow-up calls. A later SaveToDB on
                    ' this object issues no SQL unless a setter changes a value.
                    If lInPreItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.sysObjOriginalStatus
                        SaveToDB = True
                        ' A runtime error in ExecProcedure or SubCheckTotal jumps to L2 and
                        ' returns False, although the row is already written and the status is
                        ' already Original.
                        ExecProcedure(G_objService, 220, 0, lInPreItemID, 0, "", "")
                        ' Recalculation uses the keys held in memory after normalisation, so a
                        ' line without a plan recalculates only its order.
                        SubCheckTotal(lInPreMainID, lOrderBillID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' Setters cannot move a New object here, because ChangeObjStatus leaves New
                ' unchanged. Only a loaded object, or one set through ObjStatus, reaches this
                ' branch.
                Case SysObjStatusConstants.sysObjModifiedStatus
                    SubChkQty()
                    SubPrcProductionDate()
                    strSQL = GetUpdateSQL()
                    ' The update is keyed on lInPreItemID as it is held at this moment.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.sysObjOriginalStatus
                        SaveToDB = True
                        ExecProcedure(G_objService, 220, 1, lInPreItemID, 0, "", "")
                        SubCheckTotal(lInPreMainID, lOrderBillID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                ' An unchanged object saves nothing and still reports success.
                Case SysObjStatusConstants.sysObjOriginalStatus
                    SaveToDB = True
                ' Deleted status, and any value other than the three above, is refused.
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
    ''' Reads the row into a separate object first, so its plan and order keys are still known after
    ''' the delete for the totals and the log. If the key is not found, nothing is deleted and the
    ''' result is False, yet this object is still cleared below.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim oWMSInPreItem As WMSInPreItem
        If lKey < 0 Then lKey = lInPreItemID
        ' A key that cannot be resolved is reported here with a message, unlike LoadFromDB, which
        ' returns False silently.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If
        ' Set up front so that every later Exit Function, and the branch where the row is not
        ' found, returns False.
        Delete = False
        ' The connection check uses this object's service before the helper object is created.
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' Each new object needs its own SetService before it can read.
            oWMSInPreItem = New WMSInPreItem
            oWMSInPreItem.SetService(G_objService)
            If oWMSInPreItem.LoadFromDB(lKey) Then
                ' SubCheckDelete is the veto point. When it returns False, the function exits with
                ' False, no message, the row untouched and this object not cleared.
                If SubCheckDelete(lKey) = False Then
                    Exit Function
                End If
                ' Unlike insert and update, this procedure call runs before the row is removed.
                ' The second argument is 2 here, 0 after an insert and 1 after an update.
                ExecProcedure(G_objService, 220, 2, lKey, 0, "", "")
                ' The key is an Integer concatenated straight into the statement, so no quoting is
                ' involved.
                strSQL = "Delete From WMSInPreItem Where InPreItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' The fields are still in memory here, and ClearData below wipes them once the
                    ' totals and the log entry are done.
                    lObjStatus = SysObjStatusConstants.sysObjNewStatus
                    Delete = True
                    ' Uses the keys from the copy read before the delete. lKey may differ from the
                    ' row this object holds.
                    SubCheckTotal(oWMSInPreItem.InPreMainID, oWMSInPreItem.OrderBillID)
                    '写操作记录
                    SubMakeLogDelete(oWMSInPreItem)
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
        ' Reached both after a successful delete and when the key was not found. The error paths
        ' jump past it and keep the fields.
        ClearData()
        Exit Function
L1:
        ' This path keeps all fields, so an object whose delete failed can still be inspected or
        ' retried.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Sets every column field except lInPreItemID and lObjStatus, which the caller must set. A
    ''' missing row returns False without adding any message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Declared without a value, so if DB_ExecSelectSQL raises an error, rsData stays Nothing,
        ' which the check at L0 allows for.
        Dim rsData As Recordset
        On Error GoTo L0
        ' The Integer key is concatenated directly into the WHERE clause.
        rsData = G_objService.DB_ExecSelectSQL("Select * From WMSInPreItem Where InPreItemID = " & lKey, False)
        ' SELECT * by key, so the column names read below must exist in the table.
        If rsData.EOF Then
            LoadDataFromDB = False 'not found !
        Else
            LoadDataFromDB = True
            ' Each value passes through SB_MyVal, SB_MyTrim or DB_MyDate. With Option Strict Off,
            ' their results are converted implicitly to the Integer, Decimal, String or Date type
            ' of each field.
            lInPreMainID = G_objService.SB_MyVal(rsData("InPreMainID").Value)
            lBomID = G_objService.SB_MyVal(rsData("BomID").Value)
            lInPreItemType = G_objService.SB_MyVal(rsData("InPreItemType").Value)
            cInPreItemQty = G_objService.SB_MyVal(rsData("InPreItemQty").Value)
            cInPreItemPri = G_objService.SB_MyVal(rsData("InPreItemPri").Value)
            cInPreItemAmount = G_objService.SB_MyVal(rsData("InPreItemAmount").Value)
            strInPreItemCargoNo = G_objService.SB_MyTrim(rsData("InPreItemCargoNo").Value)
            strInPreItemCargoName = G_objService.SB_MyTrim(rsData("InPreItemCargoName").Value)
            strInPreItemCargoModel = G_objService.SB_MyTrim(rsData("InPreItemCargoModel").Value)
            strInPreItemDesc = G_objService.SB_MyTrim(rsData("InPreItemDesc").Value)
            strInPreItemNote = G_objService.SB_MyTrim(rsData("InPreItemNote").Value)
            lInPreItemStatus = G_objService.SB_MyVal(rsData("InPreItemStatus").Value)
            lHBillID = G_objService.SB_MyVal(rsData("HBillID").Value)
            lOrderBillID = G_objService.SB_MyVal(rsData("OrderBillID").Value)
            cInPreItemLength = G_objService.SB_MyVal(rsData("InPreItemLength").Value)
            cInPreItemWidth = G_objService.SB_MyVal(rsData("InPreItemWidth").Value)
            cInPreItemHeight = G_objService.SB_MyVal(rsData("InPreItemHeight").Value)
            cInPreItemVolumn = G_objService.SB_MyVal(rsData("InPreItemVolumn").Value)
            cInPreItemNetWt = G_objService.SB_MyVal(rsData("InPreItemNetWt").Value)
            cInPreItemWeight = G_objService.SB_MyVal(rsData("InPreItemWeight").Value)
            cInPreItemTolWt = G_objService.SB_MyVal(rsData("InPreItemTolWt").Value)
            cInPreItemTolVol = G_objService.SB_MyVal(rsData("InPreItemTolVol").Value)
            lInPrePackageID = G_objService.SB_MyVal(rsData("InPrePackageID").Value)
            cInPrePackageQty = G_objService.SB_MyVal(rsData("InPrePackageQty").Value)
            lInItemID = G_objService.SB_MyVal(rsData("InItemID").Value)
            cInPreQtyPerPackage = G_objService.SB_MyVal(rsData("InPreQtyPerPackage").Value)
            strInPreItemColor = G_objService.SB_MyTrim(rsData("InPreItemColor").Value)
            strInPreItemCode = G_objService.SB_MyTrim(rsData("InPreItemCode").Value)
            strInPreItemHSCode = G_objService.SB_MyTrim(rsData("InPreItemHSCode").Value)
            strLocationNote = G_objService.SB_MyTrim(rsData("LocationNote").Value)
            strInPreItemStyleNo = G_objService.SB_MyTrim(rsData("InPreItemStyleNo").Value)
            strInPreItemCodeNo = G_objService.SB_MyTrim(rsData("InPreItemCodeNo").Value)
            strInPreItemMatch1No = G_objService.SB_MyTrim(rsData("InPreItemMatch1No").Value)
            strInPreItemMatch2No = G_objService.SB_MyTrim(rsData("InPreItemMatch2No").Value)
            strInPreItemMatch3No = G_objService.SB_MyTrim(rsData("InPreItemMatch3No").Value)
            strInPreItemMatch4No = G_objService.SB_MyTrim(rsData("InPreItemMatch4No").Value)
            strInPreItemMatch5No = G_objService.SB_MyTrim(rsData("InPreItemMatch5No").Value)
            strInPreItemMatch6No = G_objService.SB_MyTrim(rsData("InPreItemMatch6No").Value)
            strInPreItemMatch7No = G_objService.SB_MyTrim(rsData("InPreItemMatch7No").Value)
            lInPreItemMatch1Type = G_objService.SB_MyVal(rsData("InPreItemMatch1Type").Value)
            lInPreItemMatch2Type = G_objService.SB_MyVal(rsData("InPreItemMatch2Type").Value)
            lPreItemLock = G_objService.SB_MyVal(rsData("PreItemLock").Value)
            dtProductionDate = G_objService.DB_MyDate(rsData("ProductionDate").Value)
            strPackageName = G_objService.SB_MyTrim(rsData("PackageName").Value)
            cInPrePCSPerPallet = G_objService.SB_MyVal(rsData("InPrePCSPerPallet").Value)
            strWMSLoadingProvinceNo = G_objService.SB_MyTrim(rsData("WMSLoadingProvinceNo").Value)
            strWMSLoadingCityNo = G_objService.SB_MyTrim(rsData("WMSLoadingCityNo").Value)
            strWMSLoadingAreaNo = G_objService.SB_MyTrim(rsData("WMSLoadingAreaNo").Value)
            strWMSLoadingDestination = G_objService.SB_MyTrim(rsData("WMSLoadingDestination").Value)
            strWMSDeliveryProvinceNo = G_objService.SB_MyTrim(rsData("WMSDeliveryProvinceNo").Value)
            strWMSDeliveryCityNo = G_objService.SB_MyTrim(rsData("WMSDeliveryCityNo").Value)
            strWMSDeliveryAreaNo = G_objService.SB_MyTrim(rsData("WMSDeliveryAreaNo").Value)
            strWMSDeliveryDestination = G_objService.SB_MyTrim(rsData("WMSDeliveryDestination").Value)
            strInPreItemPickPersonNo = G_objService.SB_MyTrim(rsData("InPreItemPickPersonNo").Value)
            strInPreItemPickTel = G_objService.SB_MyTrim(rsData("InPreItemPickTel").Value)
            strInPreItemDeliverPersonNo = G_objService.SB_MyTrim(rsData("InPreItemDeliverPersonNo").Value)
            strInPreItemDeliverTel = G_objService.SB_MyTrim(rsData("InPreItemDeliverTel").Value)
            lInPreInstancyType = G_objService.SB_MyVal(rsData("InPreInstancyType").Value)
            dtInPreItemPicDate = G_objService.DB_MyDate(rsData("InPreItemPicDate").Value)
            dtInPreItemDeliverDate = G_objService.DB_MyDate(rsData("InPreItemDeliverDate").Value)
            lGoType = G_objService.SB_MyVal(rsData("GoType").Value)
            lReadyItemQty = G_objService.SB_MyVal(rsData("ReadyItemQty").Value)
            lInPreItemPlanQty = G_objService.SB_MyVal(rsData("InPreItemPlanQty").Value)
            lReadyItemPkgQty = G_objService.SB_MyVal(rsData("ReadyItemPkgQty").Value)
            lInPreItemOut1ID = G_objService.SB_MyVal(rsData("InPreItemOut1ID").Value)
            lInPreItemOut2ID = G_objService.SB_MyVal(rsData("InPreItemOut2ID").Value)
            lInPreItemOut3ID = G_objService.SB_MyVal(rsData("InPreItemOut3ID").Value)
            dtExpiryDate = G_objService.DB_MyDate(rsData("ExpiryDate").Value)
            lExpressID = G_objService.SB_MyVal(rsData("ExpressID").Value)
            lMTProcessID = G_objService.SB_MyVal(rsData("MTProcessID").Value)

        End If
        ' The recordset is closed on both the found and the not-found path before returning.
        rsData.Close()
        Exit Function
L0:
        ' After an error, the recordset may still be open. It is closed only when it exists and
        ' reports adStateOpen, so the cleanup itself does not raise.
        If Not rsData Is Nothing AndAlso rsData.State = ADODB.ObjectStateEnum.adStateOpen Then rsData.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Writes every column from memory, not only the changed ones. That includes InItemID, so
    ''' saving an object read before MakeToInItem ran overwrites the link it wrote. The column list
    ''' must stay in step with LoadDataFromDB and GetInsertSQL.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update WMSInPreItem Set "
        ' Numbers are written unquoted by string concatenation, and each assignment ends with a
        ' comma except the last one.
        strSQL = strSQL & "InPreMainID=" & lInPreMainID & ","
        strSQL = strSQL & "BomID=" & lBomID & ","
        strSQL = strSQL & "InPreItemType=" & lInPreItemType & ","
        strSQL = strSQL & "InPreItemQty=" & cInPreItemQty & ","
        strSQL = strSQL & "InPreItemPri=" & cInPreItemPri & ","
        strSQL = strSQL & "InPreItemAmount=" & cInPreItemAmount & ","
        ' Every text value goes through SB_FormatSQLString and is wrapped in single quotes.
        strSQL = strSQL & "InPreItemCargoNo='" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "InPreItemCargoName='" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSQL = strSQL & "InPreItemCargoModel='" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSQL = strSQL & "InPreItemDesc='" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSQL = strSQL & "InPreItemNote='" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & "InPreItemStatus=" & lInPreItemStatus & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InPreItemLength=" & cInPreItemLength & ","
        strSQL = strSQL & "InPreItemWidth=" & cInPreItemWidth & ","
        strSQL = strSQL & "InPreItemHeight=" & cInPreItemHeight & ","
        strSQL = strSQL & "InPreItemVolumn=" & cInPreItemVolumn & ","
        strSQL = strSQL & "InPreItemNetWt=" & cInPreItemNetWt & ","
        strSQL = strSQL & "InPreItemWeight=" & cInPreItemWeight & ","
        strSQL = strSQL & "InPreItemTolWt=" & cInPreItemTolWt & ","
        strSQL = strSQL & "InPreItemTolVol=" & cInPreItemTolVol & ","
        strSQL = strSQL & "InPrePackageID=" & lInPrePackageID & ","
        strSQL = strSQL & "InPrePackageQty=" & cInPrePackageQty & ","
        strSQL = strSQL & "InItemID=" & lInItemID & ","
        strSQL = strSQL & "InPreQtyPerPackage=" & cInPreQtyPerPackage & ","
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
        strSQL = strSQL & "InPreItemMatch1Type=" & lInPreItemMatch1Type & ","
        strSQL = strSQL & "InPreItemMatch2Type=" & lInPreItemMatch2Type & ","
        strSQL = strSQL & "PreItemLock=" & lPreItemLock & ","
        ' Dates are sent as literal text in this fixed pattern, for example '2024-03-05 14:30:00'.
        strSQL = strSQL & "ProductionDate='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "InPrePCSPerPallet=" & cInPrePCSPerPallet & ","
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
        strSQL = strSQL & "InPreInstancyType=" & lInPreInstancyType & ","
        ' The blank pick and delivery dates from ClearData are written as '1900-01-01 00:00:00',
        ' since nothing at save time fills them.
        strSQL = strSQL & "InPreItemPicDate='" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InPreItemDeliverDate='" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "GoType=" & lGoType & ","
        strSQL = strSQL & "ReadyItemQty=" & lReadyItemQty & ","
        strSQL = strSQL & "InPreItemPlanQty=" & lInPreItemPlanQty & ","
        strSQL = strSQL & "ReadyItemPkgQty=" & lReadyItemPkgQty & ","
        strSQL = strSQL & "InPreItemOut1ID=" & lInPreItemOut1ID & ","
        strSQL = strSQL & "InPreItemOut2ID=" & lInPreItemOut2ID & ","
        strSQL = strSQL & "InPreItemOut3ID=" & lInPreItemOut3ID & ","
        strSQL = strSQL & "ExpiryDate='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpressID=" & lExpressID & ","
        ' There is no trailing comma on the last assignment, so a column added after it needs one
        ' here.
        strSQL = strSQL & "MTProcessID=" & lMTProcessID & ""

        ' The key comes from lInPreItemID, whose setter does not mark the object modified.
        strSQL = strSQL & " Where InPreItemID=" & lInPreItemID
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' InPreItemID is not inserted, because the database assigns it and SaveToDB reads it back. The
    ''' value list below must follow the column order one for one. InItemID is second in both lists.
    ''' </summary>
    Public Function GetInsertSQL() As String
        ' SaveToDB runs SubChkQty and SubPrcProductionDate before calling this. A direct call from
        ' elsewhere uses the fields exactly as they stand.
        Dim strSQL As String
        ' A column added to the table needs a name here, a value at the matching position below, a
        ' read in LoadDataFromDB and an assignment in GetUpdateSQL.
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
        strSQL = strSQL & "PreItemLock,"
        strSQL = strSQL & "ProductionDate,"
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
        ' This is the last column name, so no comma comes before the closing parenthesis.
        strSQL = strSQL & "MTProcessID"
        ' From here on each value must match the column at the same position above.
        strSQL = strSQL & ") Values("
        ' Values follow the names in the same order: plan key, then InItemID, then BomID.
        strSQL = strSQL & lInPreMainID & ","
        strSQL = strSQL & lInItemID & ","

        strSQL = strSQL & lBomID & ","
        strSQL = strSQL & lInPreItemType & ","
        strSQL = strSQL & cInPreItemQty & ","
        strSQL = strSQL & cInPreItemPri & ","
        strSQL = strSQL & cInPreItemAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSQL = strSQL & lInPreItemStatus & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & cInPreItemLength & ","
        strSQL = strSQL & cInPreItemWidth & ","
        strSQL = strSQL & cInPreItemHeight & ","
        strSQL = strSQL & cInPreItemVolumn & ","
        strSQL = strSQL & cInPreItemNetWt & ","
        strSQL = strSQL & cInPreItemWeight & ","
        strSQL = strSQL & cInPreItemTolWt & ","
        strSQL = strSQL & cInPreItemTolVol & ","
        strSQL = strSQL & lInPrePackageID & ","
        strSQL = strSQL & cInPrePackageQty & ","
        strSQL = strSQL & cInPreQtyPerPackage & ","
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
        strSQL = strSQL & lInPreItemMatch1Type & ","
        strSQL = strSQL & lInPreItemMatch2Type & ","
        strSQL = strSQL & lPreItemLock & ","
        ' When SaveToDB builds this, SubPrcProductionDate has already filled the production date,
        ' so no date below 1910 is inserted for it through that path.
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & cInPrePCSPerPallet & ","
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
        strSQL = strSQL & lInPreInstancyType & ","
        strSQL = strSQL & "'" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lGoType & ","
        strSQL = strSQL & lReadyItemQty & ","
        strSQL = strSQL & lInPreItemPlanQty & ","
        strSQL = strSQL & lReadyItemPkgQty & ","
        strSQL = strSQL & lInPreItemOut1ID & ","
        strSQL = strSQL & lInPreItemOut2ID & ","
        strSQL = strSQL & lInPreItemOut3ID & ","
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lExpressID & ","
        ' This is the last value, and the closing parenthesis is appended next.
        strSQL = strSQL & lMTProcessID & ""

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' The defaults treat -1 as "no link" for every key and 1900-01-01 as a blank date. Numbers
    ''' become 0 and strings become empty. Calling this also resets the status to New.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status returns to New with the key at -1, so a SaveToDB after ClearData inserts a
        ' fresh row rather than updating the old one.
        lObjStatus = SysObjStatusConstants.sysObjNewStatus
        lInPreItemID = -1
        ' Key and link fields become -1, which SubCheckTotal and MakeToInItem treat as no link
        ' because they act only on values above zero.
        lInPreMainID = -1

        lBomID = -1
        ' Type, status, lock and quantity fields become 0 rather than -1.
        lInPreItemType = 0
        cInPreItemQty = 0
        cInPreItemPri = 0
        cInPreItemAmount = 0
        strInPreItemCargoNo = ""
        strInPreItemCargoName = ""
        strInPreItemCargoModel = ""
        strInPreItemDesc = ""
        strInPreItemNote = ""
        lInPreItemStatus = 0
        lHBillID = -1
        lOrderBillID = -1
        cInPreItemLength = 0
        cInPreItemWidth = 0
        cInPreItemHeight = 0
        cInPreItemVolumn = 0
        cInPreItemNetWt = 0
        cInPreItemWeight = 0
        cInPreItemTolWt = 0
        cInPreItemTolVol = 0
        lInPrePackageID = -1
        cInPrePackageQty = 0
        ' With -1 here, MakeToInItem allows the line to be converted.
        lInItemID = -1
        cInPreQtyPerPackage = 0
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
        lInPreItemMatch1Type = 0
        lInPreItemMatch2Type = 0
        lPreItemLock = 0
        ' ProductionDate defaults to the current time, not to the blank date.
        dtProductionDate = Now()
        strPackageName = ""
        cInPrePCSPerPallet = 0
        strWMSLoadingProvinceNo = ""
        strWMSLoadingCityNo = ""
        strWMSLoadingAreaNo = ""
        strWMSLoadingDestination = ""
        strWMSDeliveryProvinceNo = ""
        strWMSDeliveryCityNo = ""
        strWMSDeliveryAreaNo = ""
        strWMSDeliveryDestination = ""
        ' The four contact fields are cleared in a different order from their declarations, and
        ' all four are still reset.
        strInPreItemDeliverTel = ""
        strInPreItemDeliverPersonNo = ""
        strInPreItemPickTel = ""
        strInPreItemPickPersonNo = ""
        lInPreInstancyType = 0
        ' This blank date is below the 1910-01-01 cutoff that SubPrcProductionDate checks.
        dtInPreItemPicDate = CDate("1900-01-01")
        dtInPreItemDeliverDate = CDate("1900-01-01")
        lGoType = 0
        lReadyItemQty = 0
        lInPreItemPlanQty = 0
        lReadyItemPkgQty = 0
        lInPreItemOut1ID = -1
        lInPreItemOut2ID = -1
        lInPreItemOut3ID = -1
        ' With the expiry left blank, SubPrcProductionDate keeps Now() as the production date.
        dtExpiryDate = CDate("1900-01-01")
        lExpressID = -1
        lMTProcessID = -1

    End Sub
    Private Sub SetDefaultNew()
        ' Only forwards to ClearData, so construction and clearing produce the same state.
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Original becomes Modified. A New object stays New, so it is still inserted and not
    ''' updated. A Deleted object stays Deleted, which SaveToDB refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Called by every field setter except InPreItemID's, after the field has already changed.
        ' SubChkQty and MakeDefFromMaterial reach it through the setters they use.
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjNewStatus
                'does nothing
            Case SysObjStatusConstants.sysObjModifiedStatus
                'does nothing
            Case SysObjStatusConstants.sysObjOriginalStatus
                lObjStatus = SysObjStatusConstants.sysObjModifiedStatus
            Case SysObjStatusConstants.sysObjDeletedStatus
                'does nothing
        End Select
    End Sub
    ''' <summary>
    ''' Looks up the line's plan and order by key, then recalculates both. If the key is not found,
    ''' nothing is recalculated.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        ' A separate object is used, so this object's fields and status stay as they are.
        Dim oInPreItem As New WMSInPreItem
        oInPreItem.SetService(G_objService)
        ' The whole row is read only to get its plan and order keys.
        If oInPreItem.LoadFromDB(lKeyID) Then
            SubCheckTotal(oInPreItem.InPreMainID, oInPreItem.OrderBillID)
        End If
    End Sub

    ''' <summary>
    ''' Every key passes, so Delete goes ahead whenever the row can be read.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKeyID As Integer) As Boolean
        SubCheckDelete = True
    End Function

    ''' <summary>
    ''' Builds one log line. For example, IDs 12, 5 and -1, cargo A1, style ST, code CD, quantity 10
    ''' and status 0 give "(Delete WMSInPreItem) -- IDs:12,5,-1| InPreItemCargoNo=A1,ST,CD|
    ''' Quantity=10,0|".
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oInPreItem As WMSInPreItem)
        Dim strData As String
        ' Trim converts the integer keys to text under Option Strict Off. Keys left at -1 are
        ' logged as -1.
        strData = "(Delete WMSInPreItem) -- IDs:" & Trim(oInPreItem.InPreItemID) & "," & Trim(oInPreItem.InPreMainID) & "," & Trim(oInPreItem.OrderBillID) & "|"
        strData = strData & " InPreItemCargoNo=" & Trim(oInPreItem.InPreItemCargoNo) & "," & Trim(oInPreItem.InPreItemStyleNo) & "," & Trim(oInPreItem.InPreItemCodeNo) & "|"
        ' The quantity is concatenated without Trim and appears as its plain Decimal text, for
        ' example 10 or 10.5.
        strData = strData & " Quantity=" & oInPreItem.InPreItemQty & "," & Trim(oInPreItem.InPreItemStatus) & "|"

        ' The log text joins a fixed prefix with strData, and the order and plan keys are also
        ' passed as separate arguments. The remaining -1 and empty-string arguments fill the other
        ' parameters.
        G_MakeLogWMS(G_objService, SysLogType.Log_MT_Maintain, "删除WMSInPreItem " & strData, oInPreItem.OrderBillID, oInPreItem.InPreMainID, -1, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub
    ''' <summary>
    ''' Recalculates the plan totals first, then the order quantities. A key of zero or less,
    ''' including the -1 default, skips that part.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal lMyInPreMainID As Integer, ByVal lMyOrderBillID As Integer)
        If lMyInPreMainID > 0 Then
            ' Each part builds its own helper object and gives it this object's service before
            ' calling it.
            Dim orcdInPreMain As New WMSInPreMain
            orcdInPreMain.SetService(G_objService)
            orcdInPreMain.CheckTotal(lMyInPreMainID)
        End If
        If lMyOrderBillID > 0 Then
            Dim objInv As New WMSFunMain
            objInv.SetService(G_objService)
            objInv.MakeOBLTotalQty(True, lMyOrderBillID)
        End If

    End Sub
    ''' <summary>
    ''' Turns one planned line, read from the database by key, into a new actual inbound line under
    ''' lMyInMainID. HBillID and OrderBillID on the new line come from the parameters, not from the
    ''' planned line. The planned line is read into a separate object, so this object's fields stay
    ''' as they are, except lInItemID.
    ''' </summary>
    Public Function MakeToInItem(ByVal lMyInPreItemID As Integer, ByVal lMyInMainID As Integer, ByVal lMyOrderBillID As Integer, ByVal lMyHBillID As Integer) As Boolean
        Dim orcdInPreItem As New WMSInPreItem
        orcdInPreItem.SetService(G_objService)
        ' The private LoadDataFromDB is used here instead of LoadFromDB. So the copy's key stays
        ' -1 and its status New, no connection check or clearing on failure happens, and any error
        ' text from the read stays on the copy while this object gets only the fixed message
        ' below.
        If orcdInPreItem.LoadDataFromDB(lMyInPreItemID) = False Then
            strErrorMsg = "出库计划货物装载错误！"
            Return False
        End If
        ' InItemID above zero means this planned line has already been converted, so a second
        ' actual line is refused. The default -1 and 0 both allow conversion. This guard works
        ' only because the link is written back after a successful save below.
        If orcdInPreItem.InItemID > 0 Then
            strErrorMsg = "已经生成实际入库，不可重复生成！"
            Return False
        End If
        ' ClearData(False) resets the new inbound object before the copy, on top of whatever its
        ' constructor set.
        Dim orcdInItem As New WMSInItem
        orcdInItem.SetService(G_objService)
        orcdInItem.ClearData(False)
        ' The inbound line's parent is the given inbound header, not the plan key of the planned
        ' line.
        orcdInItem.InMainID = lMyInMainID
        ' Both the inbound quantity and the source quantity start from the planned quantity.
        orcdInItem.InItemQty = orcdInPreItem.InPreItemQty
        orcdInItem.InFromItemQty = orcdInPreItem.InPreItemQty
        orcdInItem.InItemPri = orcdInPreItem.InPreItemPri
        orcdInItem.InItemAmount = orcdInPreItem.InPreItemAmount
        orcdInItem.InItemCargoNo = orcdInPreItem.InPreItemCargoNo
        orcdInItem.InItemCargoName = orcdInPreItem.InPreItemCargoName
        orcdInItem.InItemCargoModel = orcdInPreItem.InPreItemCargoModel
        orcdInItem.InItemDesc = orcdInPreItem.InPreItemDesc
        orcdInItem.InItemNote = orcdInPreItem.InPreItemNote
        orcdInItem.InItemStatus = orcdInPreItem.InPreItemStatus
        orcdInItem.HBillID = lMyHBillID
        orcdInItem.OrderBillID = lMyOrderBillID
        orcdInItem.InItemLength = orcdInPreItem.InPreItemLength
        orcdInItem.InItemWidth = orcdInPreItem.InPreItemWidth
        orcdInItem.InItemHeight = orcdInPreItem.InPreItemHeight
        orcdInItem.InItemVolumn = orcdInPreItem.InPreItemVolumn
        orcdInItem.InItemNetWt = orcdInPreItem.InPreItemNetWt
        orcdInItem.InItemWeight = orcdInPreItem.InPreItemWeight
        orcdInItem.InItemTolWt = orcdInPreItem.InPreItemTolWt
        orcdInItem.InItemTolVol = orcdInPreItem.InPreItemTolVol
        orcdInItem.InPackageID = orcdInPreItem.InPrePackageID
        orcdInItem.InPackageQty = orcdInPreItem.InPrePackageQty
        orcdInItem.InItemCodeNo = orcdInPreItem.InPreItemCodeNo
        orcdInItem.InItemStyleNo = orcdInPreItem.InPreItemStyleNo
        orcdInItem.InItemMatch1No = orcdInPreItem.InPreItemMatch1No
        orcdInItem.InItemMatch2No = orcdInPreItem.InPreItemMatch2No
        orcdInItem.InItemMatch3No = orcdInPreItem.InPreItemMatch3No
        orcdInItem.InItemMatch4No = orcdInPreItem.InPreItemMatch4No
        orcdInItem.InItemMatch5No = orcdInPreItem.InPreItemMatch5No
        orcdInItem.InItemMatch6No = orcdInPreItem.InPreItemMatch6No
        orcdInItem.InItemMatch7No = orcdInPreItem.InPreItemMatch7No
        orcdInItem.InItemMatch1Type = orcdInPreItem.InPreItemMatch1Type
        orcdInItem.InItemMatch2Type = orcdInPreItem.InPreItemMatch2Type
        orcdInItem.InItemColor = orcdInPreItem.InPreItemColor
        orcdInItem.InItemCode = orcdInPreItem.InPreItemCode
        orcdInItem.InItemHSCode = orcdInPreItem.InPreItemHSCode
        orcdInItem.LocationNote = orcdInPreItem.LocationNote
        orcdInItem.PackageName = orcdInPreItem.PackageName
        orcdInItem.InQtyPerPackage = orcdInPreItem.InPreQtyPerPackage
        orcdInItem.InItemPCSPerPallet = orcdInPreItem.InPrePCSPerPallet
        ' Production and expiry dates are copied unchanged, so the inbound line gets whatever the
        ' planned row held.
        orcdInItem.ProductionDate = orcdInPreItem.ProductionDate
        orcdInItem.ExpiryDate = orcdInPreItem.ExpiryDate

        ' Recomputed here on purpose, after the field-by-field copy. It replaces the InPackageQty
        ' copied earlier with a value derived from the planned quantity and the quantity per
        ' package.
        orcdInItem.InPackageQty = SubCvtPcsToPkg(G_objService, orcdInPreItem.InPreItemQty, orcdInPreItem.InPreQtyPerPackage, -1)
        ' The amount is always price × quantity, whatever amount was stored on the planned line.
        ' For example, 2.5 × 40 gives 100.
        orcdInItem.InItemAmount = orcdInPreItem.InPreItemPri * orcdInPreItem.InPreItemQty
        ' The link back to the planned line is written only if the inbound line saves. On failure
        ' the inbound line's message becomes this object's message.
        If orcdInItem.SaveToDB() Then
            lInItemID = orcdInItem.InItemID
            Dim strSQL As String
            ' The link is written with a direct update, not through SaveToDB. So there is no
            ' ExecProcedure call and no total recalculation for the planned line. If this statement
            ' fails, the function returns False, as the link is what stops a second conversion.
            ' lInItemID above is set on this object, not on the copy that was read.
            strSQL = "Update WMSInPreItem Set InItemID= " & orcdInItem.InItemID & " Where InPreItemID=" & lMyInPreItemID
            ' The update is keyed on the parameter's planned-line key. If it fails, the inbound
            ' line that was already saved stays in the database.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                strErrorMsg = "更新数据错误!"
                Return False
            End If
            Return True
        Else
            ' The inbound object's whole error text replaces this object's.
            strErrorMsg = orcdInItem.ErrorMessage
            Return False
        End If
    End Function
    ''' <summary>
    ''' Fills defaults from the material master. The cargo number is looked up first by barcode,
    ''' then by Chinese name, only while it is still empty and only among rows with ValidFlag=1. If
    ''' several rows match, the first one is used. If no material is found, only the cargo number
    ''' can change.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean
        ' Both tests read .Length, so these string fields must not be Nothing. ClearData sets them
        ' to empty strings.
        If strInPreItemCargoNo.Length = 0 AndAlso strInPreItemCode.Length > 0 Then
            Dim rsData As Recordset
            ' The barcode lookup compares MaterialBarCode with InPreItemCode, quoted through
            ' SB_FormatSQLString.
            rsData = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strInPreItemCode) & "'", False)
            If Not rsData.EOF Then
                ' Written straight to the field. The lookup alone does not mark the object
                ' modified.
                strInPreItemCargoNo = G_objService.SB_MyTrim(rsData("MaterialNo").Value)
            End If
        End If
        ' Reached with an empty cargo number only when there was no code or the barcode lookup
        ' found no row.
        If strInPreItemCargoNo.Length = 0 AndAlso strInPreItemCargoName.Length > 0 Then
            Dim rsData As Recordset
            rsData = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "'", False)
            If Not rsData.EOF Then
                strInPreItemCargoNo = G_objService.SB_MyTrim(rsData("MaterialNo").Value)
            End If
        End If
        ' These values go through the property setters, so any value that differs marks a loaded
        ' object Modified. Every listed field is replaced, including ones the caller already
        ' filled.
        If strInPreItemCargoNo.Length > 0 Then
            Dim orcdMaterial As New MTMaterial
            orcdMaterial.SetService(G_objService)
            ' MTMaterial is loaded by the cargo number text. If no material loads, control reaches
            ' End Function without Return, and the result is False, the Boolean default.
            If orcdMaterial.LoadFromDB(strInPreItemCargoNo) Then
                InPreItemCargoName = orcdMaterial.MaterialNameC
                InPreItemStyleNo = orcdMaterial.CargoStyleNo
                InPreItemCodeNo = orcdMaterial.CargoCodeNo
                InPrePCSPerPallet = orcdMaterial.PCSPerPallet
                ' The package values come from the material's Obj_Package object.
                InPreQtyPerPackage = orcdMaterial.Obj_Package.MinCount
                PackageName = orcdMaterial.Obj_Package.PackageStyle
                InPreItemLength = orcdMaterial.Obj_Package.LenCount
                InPreItemWidth = orcdMaterial.Obj_Package.WidCount
                InPreItemHeight = orcdMaterial.Obj_Package.HeiCount
                InPreItemVolumn = orcdMaterial.Obj_Package.VOLCount
                InPreItemWeight = orcdMaterial.Obj_Package.WTCount
                InPreItemNetWt = orcdMaterial.Obj_Package.NetWTCount
                ' The dimensions take priority over the package volume just copied. For example,
                ' 50 × 40 × 30 / 1000000 = 0.06.
                If cInPreItemLength > 0 And cInPreItemWidth > 0 And cInPreItemHeight > 0 Then
                    InPreItemVolumn = cInPreItemLength * cInPreItemWidth * cInPreItemHeight / 1000000
                End If
                ' Unlike SubChkQty, these three are recomputed without any positive check. A zero
                ' quantity sets all three to 0. For example, weight 1.2 × quantity 10 gives TolWt
                ' 12. They are assigned to the fields directly and do not change the status.
                cInPreItemAmount = cInPreItemPri * cInPreItemQty
                cInPreItemTolWt = cInPreItemWeight * cInPreItemQty
                cInPreItemTolVol = cInPreItemVolumn * cInPreItemQty
                Return True
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the planned line by key and, only when its BomID is above zero, asks
    ''' WMSFunMain.QtyMaxRest for the quantity left for its cargo, style and code number, limited to
    ''' the given warehouse and customer.
    ''' </summary>
    Public Function MakeBom(ByVal strCustomerNo As String, ByVal strWareHouseNo As String, ByVal lMyInPreItemID As Integer) As Boolean
        Dim orcdInPreItem As New WMSInPreItem
        orcdInPreItem.SetService(G_objService)
        Dim orcdFunMain As New WMSFunMain
        orcdFunMain.SetService(G_objService)
        If orcdInPreItem.LoadFromDB(lMyInPreItemID) AndAlso orcdInPreItem.BomID > 0 Then
            Dim cMyQty As Decimal
            ' The warehouse filter is passed as an SQL fragment that begins with And and names
            ' WMSInMain.WareHouseNo.
            cMyQty = orcdFunMain.QtyMaxRest(orcdInPreItem.InPreItemCargoNo, orcdInPreItem.InPreItemStyleNo, orcdInPreItem.InPreItemCodeNo, "And WMSInMain.WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "'", strCustomerNo)
            ' Checks whether the remaining quantity covers the planned quantity. For example, 120
            ' left against 100 planned gives 20, which passes, while 80 gives -20.
            If cMyQty - orcdInPreItem.InPreItemQty >= 0 Then

            End If
        End If
    End Function
    ''' <summary>
    ''' Normalises fields just before each insert or update. A plan key below 1 is stored as -1,
    ''' which SubCheckTotal skips.
    ''' </summary>
    Private Sub SubChkQty()
        ' Runs before the plan key goes into the SQL. For example, 0 becomes -1 and 7 stays 7.
        If lInPreMainID < 1 Then
            lInPreMainID = -1
        End If
        ' Quantity per package and pieces per pallet are never saved as zero or negative. Any such
        ' value becomes 1.
        If cInPreQtyPerPackage <= 0 Then
            cInPreQtyPerPackage = 1
        End If
        If cInPrePCSPerPallet <= 0 Then
            cInPrePCSPerPallet = 1
        End If
        ' Volume is recomputed only when all three dimensions are positive. It must be set before
        ' TolVol below, which reads it. For example, 50 × 40 × 30 / 1000000 = 0.06, and with
        ' quantity 10 TolVol becomes 0.6.
        If cInPreItemLength > 0 And cInPreItemWidth > 0 And cInPreItemHeight > 0 Then
            ' Goes through the InPreItemVolumn setter, unlike the direct field writes below.
            ' During SaveToDB the status is New or Modified, which ChangeObjStatus leaves as it
            ' is.
            InPreItemVolumn = cInPreItemLength * cInPreItemWidth * cInPreItemHeight / 1000000
        End If
        ' Each total is recomputed only when both of its inputs are positive. If the quantity or
        ' price is zero, the amount keeps its earlier value and is not set to 0. For example,
        ' price 3 and quantity 10 give amount 30.
        If cInPreItemPri > 0 And cInPreItemQty > 0 Then
            cInPreItemAmount = cInPreItemPri * cInPreItemQty
        End If
        If cInPreItemWeight > 0 And cInPreItemQty > 0 Then
            ' For example, unit weight 1.5 and quantity 4 give TolWt 6. With quantity 0, TolWt
            ' keeps its old value.
            cInPreItemTolWt = cInPreItemWeight * cInPreItemQty
        End If
        If cInPreItemVolumn > 0 And cInPreItemQty > 0 Then
            cInPreItemTolVol = cInPreItemVolumn * cInPreItemQty
        End If
    End Sub
    ''' <summary>
    ''' Runs on every insert and update. Any date below 1910-01-01 counts as blank, and that
    ''' includes the 1900-01-01 set by ClearData. A blank ProductionDate is filled with the current
    ''' time, or derived from ExpiryDate when that is set. A production date set by the caller is
    ''' kept.
    ''' </summary>
    Private Sub SubPrcProductionDate()
        If dtProductionDate < CDate("1910-01-01") Then
            ' Now() is set first and stays whenever the expiry path below does not apply or the
            ' material cannot be loaded.
            dtProductionDate = Now()
            ' The expiry path is tried only when the system value read with key 21045, converted
            ' by SB_MyVal, is 0.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21045)) = 0 Then
                ' A value of exactly 1910-01-01 00:00:00 fails both tests: it is not blank for the
                ' check above and not usable for this one.
                If dtExpiryDate > CDate("1910-01-01") AndAlso strInPreItemCargoNo.Length > 0 Then
                    Dim orcdMaterial As New MTMaterial
                    orcdMaterial.SetService(G_objService)
                    If orcdMaterial.LoadFromDB(strInPreItemCargoNo) Then
                        ' KeepDay days are subtracted from the expiry date, and its time of day is
                        ' kept. For example, KeepDay 30 with an expiry on the 31st of a month at
                        ' 08:00 gives the 1st of that month at 08:00.
                        dtProductionDate = DateAdd(DateInterval.Day, -orcdMaterial.KeepDay, dtExpiryDate)
                    End If
                End If
            End If
        End If
    End Sub
End Class
