' Holds one outbound plan line from table WMSOutPreItem in memory and keeps it in step with the
' database. LoadFromDB copies a row into the private fields, SaveToDB writes them back as an
' INSERT or UPDATE chosen by the object status, and Delete removes the row after releasing its
' allocations. Property setters mark a loaded object as changed, so an unchanged object is not
' written again. SetService must succeed before any database method, because every query goes
' through the G_objService it stores. The allocation methods load fresh copies of a plan line and
' its plan main by ID, check customer, warehouse and goods against the stock, and create
' allocation rows through WMSPalletDtl or WMSOutPreItemDtl; CheckTotal and SubCheckTotal then
' recompute the allocated quantity of the line and the totals of its plan main and order bill.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports ADODB



Public Class WMSOutPreItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Object status read by SaveToDB: 0 inserts, 2 updates, 1 writes nothing and any other value
    ''' fails. LoadFromDB sets 1 after a successful read, ClearData and Delete set 0, and
    ''' ChangeObjStatus moves ValidConstants to UpdateConstants when a setter changes a value.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Last error text, exposed by ErrorMessage. Some paths overwrite it and others append to it
    ''' (LoadFromDB, SaveToDB, Delete and LoadDataFromDB add ErrorToString), and ClearData does not
    ''' reset it, so it belongs to the most recent call that returned False.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' A new object starts as an empty record with every ID at -1 and status 0, so its first
    ''' SaveToDB takes the insert path.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the server only when its connection is open; on a closed connection it returns False
    ''' and keeps whatever server was stored before. Every database method in this class calls the
    ''' stored server, so this call has to succeed first.
    ''' </summary>
    Public Function SetService(objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' The setter writes the raw value and skips ChangeObjStatus, so a caller can force the next
    ''' SaveToDB onto the insert path with 0, or make it return True without writing with 1.
    ''' </summary>
    Public Property ObjStatus As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(value As SysConst.SysObjStatusConstants)
            If lObjStatus <> value Then
                lObjStatus = value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get

    End Property
    '定义的变量
    Private lOutPreItemID As Integer
    ''' <summary>
    ''' ID fields use -1 for none: ClearData sets them to -1, SubChkQty turns HBillID and
    ''' OrderBillID below 1 into -1, and SubCheckTotal only acts on IDs above 0.
    ''' </summary>
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lOutItemID As Integer  '出库货物的OutItemID
    Private lOrderBillID As Integer
    Private lHBillID As Integer   '工作单号

    Private lExpressID As Integer  '客户订单包含明细的名称,"",车号等信息
    Private lBomID As Integer
    Private lPreOutExt1ID As Integer
    Private lPreOutExt2ID As Integer
    Private lPreOutExt3ID As Integer

    Private lOutPreItemTye As Integer  '1：直接拿取  2：移位拿取（先移位到直接拿取区）
    Private cOutPreItemQty As Decimal '出货的计划
    Private cOutPreItemPri As Decimal
    Private cOutPreItemPriCost As Decimal
    Private cOutPreItemAmount As Decimal
    Private strOutPreItemCargoNo As String
    Private strOutPreItemCargoName As String


    Private cOutPrePackageQty As Decimal
    Private cOutPreQtyPerPackage As Decimal

    Private cOutPreItemLength As Decimal
    Private cOutPreItemWidth As Decimal
    Private cOutPreItemHeight As Decimal
    Private cOutPreItemWeight As Decimal
    Private cOutPreItemVolumn As Decimal
    Private cOutPreItemNetWt As Decimal
    Private cOutPreItemTolWt As Decimal
    Private cOutPreItemTolVol As Decimal
    Private cOutPreItemTolNetWt As Decimal

    Private strOutPreItemCargoModel As String
    Private lOutPrePackageID As Integer
    Private cOutPreItemOutQty As Decimal '已经出库的件数

    Private strOutPreItemBarCode As String
    Private lMTProcessID As Integer

    ''' <summary>
    ''' ReadyItemQty and ReadyPkgQty are rewritten in the database by CheckTotal from the allocation
    ''' rows; the InStock and Inventory values are only loaded, saved and cleared in this class.
    ''' </summary>
    Private cInStockItemQty As Decimal
    Private cInStockPkgQty As Decimal
    Private cReadyItemQty As Decimal
    Private cReadyPkgQty As Decimal
    Private cInventoryQty As Decimal
    Private cInventoryPkg As Decimal

    Private strOutPreItemColor As String
    Private strOutPreItemCode As String
    Private strOutPreItemHSCode As String
    Private strPackageName As String
    Private strOutPreItemStyleNo As String
    Private strOutPreItemCodeNo As String
    Private strOutPreItemDesc As String
    Private strOutPreItemNote As String

    Private strOutPreItemMatch1No As String
    Private strOutPreItemMatch2No As String
    Private strOutPreItemMatch3No As String
    Private strOutPreItemMatch4No As String
    Private strOutPreItemMatch5No As String
    Private strOutPreItemMatch6No As String
    Private strOutPreItemMatch7No As String

    Private lOutPreItemMatch1Type As Integer
    Private lOutPreItemMatch2Type As Integer
    Private lOutPreItemStatus As Integer

    ''' <summary>
    ''' The row key. Its setter does not call ChangeObjStatus, so changing it alone does not make
    ''' SaveToDB write; when a write does happen, GetUpdateSQL targets the row with this ID, and
    ''' LoadFromDB, CopyFromDB and Delete fall back to it when called without a key.
    ''' </summary>
    Public Property OutPreItemID() As Integer
        Get
            OutPreItemID = lOutPreItemID
        End Get
        Set(Value As Integer)
            lOutPreItemID = Value
        End Set
    End Property

    ''' <summary>
    ''' Like the other data setters, it marks the object changed only when the value differs, so
    ''' assigning the same value to a loaded object leaves its status alone and SaveToDB writes
    ''' nothing. SubCheckTotal uses this ID after each save to refresh the plan main's totals.
    ''' </summary>
    Public Property OutPreMainID() As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(Value As Integer)
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in the OutMainID column of this line; the checks that block deletion, allocation and
    ''' allocation cancelling read OutMainID from the plan main row, not from this field.
    ''' </summary>
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loaded, saved and reset to -1 by ClearData; no method in this class reads it otherwise.
    ''' </summary>
    Public Property BomID() As Integer
        Get
            BomID = lBomID
        End Get
        Set(Value As Integer)
            If lBomID <> Value Then
                lBomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ExpressID() As Integer
        Get
            ExpressID = lExpressID
        End Get
        Set(Value As Integer)
            If lExpressID <> Value Then
                lExpressID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three PreOutExt IDs are carried through load, save and clear unchanged, with -1 as their
    ''' empty value.
    ''' </summary>
    Public Property PreOutExt1ID() As Integer
        Get
            PreOutExt1ID = lPreOutExt1ID
        End Get
        Set(Value As Integer)
            If lPreOutExt1ID <> Value Then
                lPreOutExt1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOutExt2ID() As Integer
        Get
            PreOutExt2ID = lPreOutExt2ID
        End Get
        Set(Value As Integer)
            If lPreOutExt2ID <> Value Then
                lPreOutExt2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PreOutExt3ID() As Integer
        Get
            PreOutExt3ID = lPreOutExt3ID
        End Get
        Set(Value As Integer)
            If lPreOutExt3ID <> Value Then
                lPreOutExt3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemTye() As Integer
        Get
            OutPreItemTye = lOutPreItemTye
        End Get
        Set(Value As Integer)
            If lOutPreItemTye <> Value Then
                lOutPreItemTye = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Planned piece quantity. On an update SubCheckUpdate requires it to be at least
    ''' OutPreItemOutQty and at least ReadyItemQty, and SubChkQty multiplies it by price, weight and
    ''' volume to refresh the totals on every save.
    ''' </summary>
    Public Property OutPreItemQty() As Decimal
        Get
            OutPreItemQty = cOutPreItemQty
        End Get
        Set(Value As Decimal)
            If cOutPreItemQty <> Value Then
                cOutPreItemQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When both price and quantity are above zero, SubChkQty overwrites OutPreItemAmount with
    ''' their product on save, so an amount set by hand does not survive in that case.
    ''' </summary>
    Public Property OutPreItemPri() As Decimal
        Get
            OutPreItemPri = cOutPreItemPri
        End Get
        Set(Value As Decimal)
            If cOutPreItemPri <> Value Then
                cOutPreItemPri = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemPriCost() As Decimal
        Get
            OutPreItemPriCost = cOutPreItemPriCost
        End Get
        Set(Value As Decimal)
            If cOutPreItemPriCost <> Value Then
                cOutPreItemPriCost = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Recomputed on save only when price and quantity are both positive; with a zero price or zero
    ''' quantity the amount set here is stored as given.
    ''' </summary>
    Public Property OutPreItemAmount() As Decimal
        Get
            OutPreItemAmount = cOutPreItemAmount
        End Get
        Set(Value As Decimal)
            If cOutPreItemAmount <> Value Then
                cOutPreItemAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Matched against the in-item's cargo number by the allocation methods and used by
    ''' MakeDefFromMaterial to load the material. VB string comparison treats Nothing and "" as
    ''' equal, so assigning Nothing to an empty field does not mark the object changed.
    ''' </summary>
    Public Property OutPreItemCargoNo() As String
        Get
            OutPreItemCargoNo = strOutPreItemCargoNo
        End Get
        Set(Value As String)
            If strOutPreItemCargoNo <> Value Then
                strOutPreItemCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCargoName() As String
        Get
            OutPreItemCargoName = strOutPreItemCargoName
        End Get
        Set(Value As String)
            If strOutPreItemCargoName <> Value Then
                strOutPreItemCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Compared with OutPreItemQty in SubCheckUpdate: an update fails when this shipped quantity
    ''' exceeds the planned one.
    ''' </summary>
    Public Property OutPreItemOutQty() As Decimal
        Get
            OutPreItemOutQty = cOutPreItemOutQty
        End Get
        Set(Value As Decimal)
            If cOutPreItemOutQty <> Value Then
                cOutPreItemOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SubChkQty turns any value below 1 into -1 before saving, and SubCheckTotal refreshes the
    ''' order bill totals through WMSFunMain only for values above 0.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Normalised by SubChkQty the same way as OrderBillID: values below 1 become -1 on save.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPrePackageID() As Integer
        Get
            OutPrePackageID = lOutPrePackageID
        End Get
        Set(Value As Integer)
            If lOutPrePackageID <> Value Then
                lOutPrePackageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' MakeFromInItem fills this from SubCvtPcsToPkg; SubChkQty does not recompute it when the
    ''' piece quantity changes.
    ''' </summary>
    Public Property OutPrePackageQty() As Decimal
        Get
            OutPrePackageQty = cOutPrePackageQty
        End Get
        Set(Value As Decimal)
            If cOutPrePackageQty <> Value Then
                cOutPrePackageQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored and loaded with the row; nothing in this class reads it during allocation.
    ''' </summary>
    Public Property OutItemID() As Integer
        Get
            OutItemID = lOutItemID
        End Get
        Set(Value As Integer)
            If lOutItemID <> Value Then
                lOutItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InStockPkgQty As Decimal
        Get
            InStockPkgQty = cInStockPkgQty
        End Get
        Set(value As Decimal)
            If cInStockPkgQty <> value Then
                cInStockPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InStockItemQty As Decimal
        Get
            InStockItemQty = cInStockItemQty
        End Get
        Set(value As Decimal)
            If cInStockItemQty <> value Then
                cInStockItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReadyPkgQty As Decimal
        Get
            ReadyPkgQty = cReadyPkgQty
        End Get
        Set(value As Decimal)
            If cReadyPkgQty <> value Then
                cReadyPkgQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' CheckTotal writes this column straight to the database from the sum of non-plane allocation
    ''' rows, without changing this object's field. SubCheckUpdate rejects an update where it
    ''' exceeds OutPreItemQty, and MakeItemAllocatePlane, MakeItemAllocateInItemDtl and
    ''' MakeItemAllocatePalletDtl subtract it from the planned quantity to find what is still
    ''' needed.
    ''' </summary>
    Public Property ReadyItemQty As Decimal
        Get
            ReadyItemQty = cReadyItemQty
        End Get
        Set(value As Decimal)
            If cReadyItemQty <> value Then
                cReadyItemQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SubChkQty raises values of 0 or below to 1 on save, and CheckTotal substitutes 1 for 0 when
    ''' converting pieces to packages.
    ''' </summary>
    Public Property OutPreQtyPerPackage() As Decimal
        Get
            OutPreQtyPerPackage = cOutPreQtyPerPackage
        End Get
        Set(Value As Decimal)
            If cOutPreQtyPerPackage <> Value Then
                cOutPreQtyPerPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemColor() As String
        Get
            OutPreItemColor = strOutPreItemColor
        End Get
        Set(Value As String)
            If strOutPreItemColor <> Value Then
                strOutPreItemColor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' MakeDefFromMaterial looks this value up in MTMaterial.MaterialBarCode when no cargo number
    ''' is set.
    ''' </summary>
    Public Property OutPreItemCode() As String
        Get
            OutPreItemCode = strOutPreItemCode
        End Get
        Set(Value As String)
            If (strOutPreItemCode <> Value) Then
                strOutPreItemCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemHSCode As String
        Get
            OutPreItemHSCode = strOutPreItemHSCode
        End Get
        Set(value As String)
            If strOutPreItemHSCode <> value Then
                strOutPreItemHSCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCargoModel() As String
        Get
            OutPreItemCargoModel = strOutPreItemCargoModel
        End Get
        Set(Value As String)
            If strOutPreItemCargoModel <> Value Then
                strOutPreItemCargoModel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemDesc As String
        Get
            OutPreItemDesc = strOutPreItemDesc
        End Get
        Set(value As String)
            If strOutPreItemDesc <> value Then
                strOutPreItemDesc = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemNote As String
        Get
            OutPreItemNote = strOutPreItemNote
        End Get
        Set(value As String)
            If strOutPreItemNote <> value Then
                strOutPreItemNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The allocation methods require the in-item's style number, after SB_MyTrim, to equal this
    ''' value exactly, together with cargo number and code number.
    ''' </summary>
    Public Property OutPreItemStyleNo() As String
        Get
            OutPreItemStyleNo = strOutPreItemStyleNo
        End Get
        Set(Value As String)
            If (strOutPreItemStyleNo <> Value) Then
                strOutPreItemStyleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCodeNo() As String
        Get
            OutPreItemCodeNo = strOutPreItemCodeNo
        End Get
        Set(Value As String)
            If (strOutPreItemCodeNo <> Value) Then
                strOutPreItemCodeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InventoryPkg As Decimal
        Get
            InventoryPkg = cInventoryPkg
        End Get
        Set(value As Decimal)
            If cInventoryPkg <> value Then
                cInventoryPkg = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InventoryQty As Decimal
        Get
            InventoryQty = cInventoryQty
        End Get
        Set(value As Decimal)
            If cInventoryQty <> value Then
                cInventoryQty = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When length, width and height are all positive, SubChkQty recomputes OutPreItemVolumn from
    ''' them on save.
    ''' </summary>
    Public Property OutPreItemLength() As Decimal
        Get
            OutPreItemLength = cOutPreItemLength
        End Get
        Set(Value As Decimal)
            If cOutPreItemLength <> Value Then
                cOutPreItemLength = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemWidth() As Decimal
        Get
            OutPreItemWidth = cOutPreItemWidth
        End Get
        Set(Value As Decimal)
            If cOutPreItemWidth <> Value Then
                cOutPreItemWidth = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemHeight() As Decimal
        Get
            OutPreItemHeight = cOutPreItemHeight
        End Get
        Set(Value As Decimal)
            If cOutPreItemHeight <> Value Then
                cOutPreItemHeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Overwritten on save with OutPreItemVolumn × OutPreItemQty when both are positive; otherwise
    ''' stored as set.
    ''' </summary>
    Public Property OutPreItemTolVol() As Decimal
        Get
            OutPreItemTolVol = cOutPreItemTolVol
        End Get
        Set(Value As Decimal)
            If cOutPreItemTolVol <> Value Then
                cOutPreItemTolVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property




    Public Property PackageName() As String
        Get
            PackageName = strPackageName
        End Get
        Set(Value As String)
            If strPackageName <> Value Then
                strPackageName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-piece volume. SubChkQty sets it from length × width × height / 1,000,000 when all three
    ''' are positive, for example 100 × 50 × 40 = 200,000, giving 0.2.
    ''' </summary>
    Public Property OutPreItemVolumn() As Decimal
        Get
            OutPreItemVolumn = cOutPreItemVolumn
        End Get
        Set(Value As Decimal)
            If cOutPreItemVolumn <> Value Then
                cOutPreItemVolumn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemNetWt() As Decimal
        Get
            OutPreItemNetWt = cOutPreItemNetWt
        End Get
        Set(Value As Decimal)
            If cOutPreItemNetWt <> Value Then
                cOutPreItemNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Per-piece weight; SubChkQty multiplies it by the quantity into OutPreItemTolWt when both are
    ''' positive, e.g. 1.5 × 20 = 30.
    ''' </summary>
    Public Property OutPreItemWeight() As Decimal
        Get
            OutPreItemWeight = cOutPreItemWeight
        End Get
        Set(Value As Decimal)
            If cOutPreItemWeight <> Value Then
                cOutPreItemWeight = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemTolWt() As Decimal
        Get
            OutPreItemTolWt = cOutPreItemTolWt
        End Get
        Set(Value As Decimal)
            If cOutPreItemTolWt <> Value Then
                cOutPreItemTolWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemTolNetWt() As Decimal
        Get
            OutPreItemTolNetWt = cOutPreItemTolNetWt
        End Get
        Set(Value As Decimal)
            If cOutPreItemTolNetWt <> Value Then
                cOutPreItemTolNetWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemBarCode() As String
        Get
            OutPreItemBarCode = strOutPreItemBarCode
        End Get
        Set(Value As String)
            If strOutPreItemBarCode <> Value Then
                strOutPreItemBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTProcessID() As Integer
        Get
            MTProcessID = lMTProcessID
        End Get
        Set(Value As Integer)
            If lMTProcessID <> Value Then
                lMTProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The seven match numbers and two match types are passed unchanged into the stock and
    ''' allocation queries, and MakeItemAllocateInItemDtl requires each barcode's in-item match
    ''' numbers 1 to 7 to equal these.
    ''' </summary>
    Public Property OutPreItemMatch1No() As String
        Get
            OutPreItemMatch1No = strOutPreItemMatch1No
        End Get
        Set(Value As String)
            If strOutPreItemMatch1No <> Value Then
                strOutPreItemMatch1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemMatch2No() As String
        Get
            OutPreItemMatch2No = strOutPreItemMatch2No
        End Get
        Set(Value As String)
            If strOutPreItemMatch2No <> Value Then
                strOutPreItemMatch2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemMatch3No() As String
        Get
            OutPreItemMatch3No = strOutPreItemMatch3No
        End Get
        Set(Value As String)
            If strOutPreItemMatch3No <> Value Then
                strOutPreItemMatch3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemMatch4No() As String
        Get
            OutPreItemMatch4No = strOutPreItemMatch4No
        End Get
        Set(Value As String)
            If strOutPreItemMatch4No <> Value Then
                strOutPreItemMatch4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch5No() As String
        Get
            OutPreItemMatch5No = strOutPreItemMatch5No
        End Get
        Set(Value As String)
            If strOutPreItemMatch5No <> Value Then
                strOutPreItemMatch5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch6No() As String
        Get
            OutPreItemMatch6No = strOutPreItemMatch6No
        End Get
        Set(Value As String)
            If strOutPreItemMatch6No <> Value Then
                strOutPreItemMatch6No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch7No() As String
        Get
            OutPreItemMatch7No = strOutPreItemMatch7No
        End Get
        Set(Value As String)
            If strOutPreItemMatch7No <> Value Then
                strOutPreItemMatch7No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemMatch1Type() As Integer
        Get
            OutPreItemMatch1Type = lOutPreItemMatch1Type
        End Get
        Set(Value As Integer)
            If lOutPreItemMatch1Type <> Value Then
                lOutPreItemMatch1Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemMatch2Type() As Integer
        Get
            OutPreItemMatch2Type = lOutPreItemMatch2Type
        End Get
        Set(Value As Integer)
            If lOutPreItemMatch2Type <> Value Then
                lOutPreItemMatch2Type = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Line status column; it is loaded, saved and cleared to 0 here, with no rule applied to it in
    ''' this class.
    ''' </summary>
    Public Property OutPreItemStatus() As Integer
        Get
            OutPreItemStatus = lOutPreItemStatus
        End Get
        Set(Value As Integer)
            If lOutPreItemStatus <> Value Then
                lOutPreItemStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row into this object. A key below 0 falls back to the current ID; when that is
    ''' also below 0 it returns False without touching the error text. Key 0 passes this check and
    ''' reaches the query.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1


        If lKey < 0 Then
            lKey = lOutPreItemID
        End If
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        ' LoadDataFromDB returns False with no message of its own when no row matches, so a
        ' missing key ends at L1 with the fields cleared.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = False Then
                GoTo L1
            Else
                ' The ID is set only after a successful read, so the object keeps the key it
                ' loaded and a later update targets that row.
                lOutPreItemID = lKey
                LoadFromDB = True
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Status 1 makes the next SaveToDB return True without writing until a setter changes a
        ' value.
        lObjStatus = 1
        Exit Function
L1:
        ' Any failure resets every field, the ID to -1 and the status to 0, so afterwards the
        ' object behaves like a new one and a later SaveToDB would insert.
        ClearData(False)

        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into an unsaved copy: status 0 makes the next SaveToDB insert a new row,
    ''' and the generated ID then replaces the old one. When the object already holds that row
    ''' unchanged at status 1, it is not reloaded; on both paths the ID is set to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOutPreItemID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOutPreItemID And lObjStatus = 1 Then
            lOutPreItemID = -1
            lObjStatus = 0
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) = True Then
            lOutPreItemID = -1
            lObjStatus = 0
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function


    ''' <summary>
    ''' Writes the object according to its status. Both write paths run SubChkQty first so the
    ''' normalised IDs and recomputed totals are part of the SQL, and both refresh the plan main and
    ''' order bill totals after a successful write.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        Dim strSQL As String

        On Error GoTo L2
        If G_objService.DB_IsConnect = True Then
            Select Case lObjStatus
                Case 0
                    SubChkQty()
                    strSQL = GetInsertSQL()
                    ' The new key comes from DB_GetInsertID; only a value above 0 counts as
                    ' success, and on success status becomes 1 so a second SaveToDB writes
                    ' nothing.
                    lOutPreItemID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOutPreItemID > 0 Then
                        lObjStatus = 1
                        SaveToDB = True
                        ' Runs after the insert so the new line's quantities are included when the
                        ' plan main and order bill totals are recomputed.
                        SubCheckTotal(lOutPreMainID, lOrderBillID)
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L2
                    End If
                ' Only this update path runs SubCheckUpdate. The SQL is built before the check,
                ' but a failed check returns False with status still 2 and nothing written.
                Case 2
                    SubChkQty()
                    strSQL = GetUpdateSQL()
                    ' Leaving here keeps the return value False and the message set by
                    ' SubCheckUpdate, without ErrorToString appended.
                    If SubCheckUpdate() = False Then
                        Exit Function
                    End If
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = 1
                        SaveToDB = True
                        ' After the row is updated, ExecProcedure is called with codes 215 and 1
                        ' for this line; Delete makes the same call with 2 before it deletes. Both
                        ' happen before the totals are refreshed.
                        ExecProcedure(G_objService, 215, 1, lOutPreItemID, 0, "", "")
                        SubCheckTotal(lOutPreMainID, lOrderBillID)
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L2
                    End If
                Case 1
                    SaveToDB = True
                    Exit Function
                ' Any other status, reachable through the ObjStatus setter, fails with a status
                ' error.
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
    ''' Deletes the row with the given key, or the current ID when none is given. The row is first
    ''' loaded into a temporary copy so its plan main and order bill IDs remain available for totals
    ''' and the log after it is gone, and allocations are cancelled while the row still exists so
    ''' the CheckTotal inside MakeItemAllocateCancel can find it.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        Dim strSQL As String
        Dim oTmpPreItem As WMSOutPreItem

        On Error GoTo L1
        If lKey < 0 Then
            lKey = lOutPreItemID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect = True Then
            ' Key 0 is rejected here with its own message, after negative keys were caught above.
            If lKey <= 0 Then
                strErrorMsg = "OutPreItemID错误!"
                Return False
            End If

            ' A fresh object is used so this object's fields and status are not disturbed by the
            ' lookup. If the row cannot be loaded, Delete returns False with no message of its own
            ' and still reaches ClearData below.
            oTmpPreItem = New WMSOutPreItem
            oTmpPreItem.SetService(G_objService)
            If oTmpPreItem.LoadFromDB(lKey) = True Then
                ' SubCheckDelete refuses when the plan main has an OutMainID above 0; at that
                ' point nothing has been changed yet.
                If SubCheckDelete(lKey) = False Then
                    Return False
                End If
                ExecProcedure(G_objService, 215, 2, lKey, 0, "", "")
                ' The delete goes ahead whatever this returns.
                MakeItemAllocateCancel(lKey)


                strSQL = "Delete From WMSOutPreItem Where OutPreItemID= " & lKey
                If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                    ' Status 0 here and the ClearData call below leave this object as an empty new
                    ' record once the row is gone.
                    lObjStatus = 0
                    Delete = True
                    ' Totals and log use the temporary copy, since the row can no longer be read.
                    SubCheckTotal(oTmpPreItem.OutPreMainID, oTmpPreItem.OrderBillID)
                    SubMakeLogDelete(oTmpPreItem)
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
        Call ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with SELECT * and copies each column into its field, through SB_MyVal for
    ''' numbers and SB_MyTrim for text; returns False with no message when no row matches. It sets
    ''' neither lOutPreItemID nor the status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim pobjRS As Recordset

        On Error GoTo L0

        pobjRS = G_objService.DB_ExecSelectSQL("Select * From " & "WMSOutPreItem Where OutPreItemID = " & lKey, False)

        If pobjRS.EOF Then
            LoadDataFromDB = False
            pobjRS.Close()
            Exit Function
        End If


        LoadDataFromDB = True
        ' Each column read here must also appear in GetUpdateSQL, GetInsertSQL and ClearData, or
        ' its value is dropped on the next save or kept from an earlier load.
        lOutPreMainID = G_objService.SB_MyVal(pobjRS.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(pobjRS.Fields("OutMainID").Value)
        lExpressID = G_objService.SB_MyVal(pobjRS.Fields("ExpressID").Value)
        lBomID = G_objService.SB_MyVal(pobjRS.Fields("BomID").Value)

        lPreOutExt1ID = G_objService.SB_MyVal(pobjRS.Fields("PreOutExt1ID").Value)
        lPreOutExt2ID = G_objService.SB_MyVal(pobjRS.Fields("PreOutExt2ID").Value)
        lPreOutExt3ID = G_objService.SB_MyVal(pobjRS.Fields("PreOutExt3ID").Value)

        lOutPreItemTye = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemTye").Value)
        cOutPreItemQty = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemQty").Value)
        cOutPreItemPri = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemPri").Value)
        cOutPreItemPriCost = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemPriCost").Value)
        cOutPreItemAmount = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemAmount").Value)
        strOutPreItemCargoNo = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemCargoNo").Value)
        strOutPreItemCargoName = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemCargoName").Value)

        cOutPreItemOutQty = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemOutQty").Value)
        lOrderBillID = G_objService.SB_MyVal(pobjRS.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(pobjRS.Fields("HBillID").Value)

        lOutPrePackageID = G_objService.SB_MyVal(pobjRS.Fields("OutPrePackageID").Value)
        cOutPrePackageQty = G_objService.SB_MyVal(pobjRS.Fields("OutPrePackageQty").Value)

        lOutItemID = G_objService.SB_MyVal(pobjRS.Fields("OutItemID").Value)

        cInStockPkgQty = G_objService.SB_MyVal(pobjRS.Fields("InStockPkgQty").Value)
        cInStockItemQty = G_objService.SB_MyVal(pobjRS.Fields("InStockItemQty").Value)
        cReadyPkgQty = G_objService.SB_MyVal(pobjRS.Fields("ReadyPkgQty").Value)
        cReadyItemQty = G_objService.SB_MyVal(pobjRS.Fields("ReadyItemQty").Value)
        cOutPreQtyPerPackage = G_objService.SB_MyVal(pobjRS.Fields("OutPreQtyPerPackage").Value)
        strOutPreItemColor = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemColor").Value)
        strOutPreItemCode = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemCode").Value)
        strOutPreItemHSCode = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemHSCode").Value)
        strOutPreItemCargoModel = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemCargoModel").Value)
        strOutPreItemDesc = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemDesc").Value)
        strOutPreItemNote = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemNote").Value)


        strOutPreItemStyleNo = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemStyleNo").Value)
        strOutPreItemCodeNo = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemCodeNo").Value)

        strOutPreItemMatch1No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch1No").Value)
        strOutPreItemMatch2No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch2No").Value)
        strOutPreItemMatch3No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch3No").Value)
        strOutPreItemMatch4No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch4No").Value)
        strOutPreItemMatch5No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch5No").Value)
        strOutPreItemMatch6No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch6No").Value)
        strOutPreItemMatch7No = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemMatch7No").Value)

        lOutPreItemMatch1Type = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemMatch1Type").Value)
        lOutPreItemMatch2Type = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemMatch2Type").Value)
        lOutPreItemStatus = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemStatus").Value)

        cInventoryPkg = G_objService.SB_MyVal(pobjRS.Fields("InventoryPkg").Value)
        cInventoryQty = G_objService.SB_MyVal(pobjRS.Fields("InventoryQty").Value)

        cOutPreItemLength = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemLength").Value)
        cOutPreItemWidth = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemWidth").Value)
        cOutPreItemHeight = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemHeight").Value)
        cOutPreItemTolVol = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemTolVol").Value)

        strPackageName = G_objService.SB_MyTrim(pobjRS.Fields("PackageName").Value)

        cOutPreItemVolumn = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemVolumn").Value)
        cOutPreItemNetWt = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemNetWt").Value)
        cOutPreItemWeight = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemWeight").Value)
        cOutPreItemTolWt = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemTolWt").Value)
        cOutPreItemTolNetWt = G_objService.SB_MyVal(pobjRS.Fields("OutPreItemTolNetWt").Value)

        strOutPreItemBarCode = G_objService.SB_MyTrim(pobjRS.Fields("OutPreItemBarCode").Value)
        lMTProcessID = G_objService.SB_MyVal(pobjRS.Fields("MTProcessID").Value)
        pobjRS.Close()


        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' If the query itself failed pobjRS is still Nothing, so the recordset is closed only when
        ' it exists and is open.
        If Not pobjRS Is Nothing AndAlso pobjRS.State = ADODB.ObjectStateEnum.adStateOpen Then pobjRS.Close()
        LoadDataFromDB = False

    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every field except the key, joining numbers as text and passing
    ''' each string through SB_FormatSQLString inside single quotes. The target row is the current
    ''' lOutPreItemID.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strTmp As String

        strTmp = "Update " & "WMSOutPreItem Set "

        strTmp = strTmp & "OutPreMainID=" & lOutPreMainID & ","
        strTmp = strTmp & "OutMainID=" & lOutMainID & ","
        strTmp = strTmp & "ExpressID=" & lExpressID & ","
        strTmp = strTmp & "BomID=" & lBomID & ","

        strTmp = strTmp & "PreOutExt1ID=" & lPreOutExt1ID & ","
        strTmp = strTmp & "PreOutExt2ID=" & lPreOutExt2ID & ","
        strTmp = strTmp & "PreOutExt3ID=" & lPreOutExt3ID & ","

        strTmp = strTmp & "OutPreItemTye=" & lOutPreItemTye & ","
        strTmp = strTmp & "OutPreItemQty=" & cOutPreItemQty & ","
        strTmp = strTmp & "OutPreItemPri=" & cOutPreItemPri & ","
        strTmp = strTmp & "OutPreItemPriCost=" & cOutPreItemPriCost & ","
        strTmp = strTmp & "OutPreItemAmount=" & cOutPreItemAmount & ","
        strTmp = strTmp & "OutPreItemCargoNo='" & G_objService.SB_FormatSQLString(strOutPreItemCargoNo) & "',"
        strTmp = strTmp & "OutPreItemCargoName='" & G_objService.SB_FormatSQLString(strOutPreItemCargoName) & "',"
        strTmp = strTmp & "OutPreItemOutQty=" & cOutPreItemOutQty & ","
        strTmp = strTmp & "OrderBillID=" & lOrderBillID & ","
        strTmp = strTmp & "HBillID=" & lHBillID & ","

        strTmp = strTmp & "OutPrePackageID=" & lOutPrePackageID & ","
        strTmp = strTmp & "OutPrePackageQty=" & cOutPrePackageQty & ","

        strTmp = strTmp & "OutItemID=" & lOutItemID & ","

        strTmp = strTmp & "InStockPkgQty=" & cInStockPkgQty & ","
        strTmp = strTmp & "InStockItemQty=" & cInStockItemQty & ","
        strTmp = strTmp & "ReadyPkgQty=" & cReadyPkgQty & ","
        strTmp = strTmp & "ReadyItemQty=" & cReadyItemQty & ","
        strTmp = strTmp & "OutPreQtyPerPackage=" & cOutPreQtyPerPackage & ","
        strTmp = strTmp & "OutPreItemColor='" & G_objService.SB_FormatSQLString(strOutPreItemColor) & "',"
        strTmp = strTmp & "OutPreItemCode='" & G_objService.SB_FormatSQLString(strOutPreItemCode) & "',"
        strTmp = strTmp & "OutPreItemHSCode='" & G_objService.SB_FormatSQLString(strOutPreItemHSCode) & "',"
        strTmp = strTmp & "OutPreItemCargoModel='" & G_objService.SB_FormatSQLString(strOutPreItemCargoModel) & "',"
        strTmp = strTmp & "OutPreItemDesc='" & G_objService.SB_FormatSQLString(strOutPreItemDesc) & "',"
        strTmp = strTmp & "OutPreItemNote='" & G_objService.SB_FormatSQLString(strOutPreItemNote) & "',"

        strTmp = strTmp & "OutPreItemStyleNo='" & G_objService.SB_FormatSQLString(strOutPreItemStyleNo) & "',"
        strTmp = strTmp & "OutPreItemCodeNo='" & G_objService.SB_FormatSQLString(strOutPreItemCodeNo) & "',"

        strTmp = strTmp & "OutPreItemMatch1No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch1No) & "',OutPreItemMatch2No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch2No) & "',OutPreItemMatch3No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch3No) & "',OutPreItemMatch4No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch4No) & "',OutPreItemMatch5No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch5No) & "',OutPreItemMatch6No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch6No) & "',OutPreItemMatch7No='" & G_objService.SB_FormatSQLString(strOutPreItemMatch7No) & "',"
        strTmp = strTmp & "OutPreItemMatch1Type=" & lOutPreItemMatch1Type & ",OutPreItemMatch2Type=" & lOutPreItemMatch2Type & ","
        strTmp = strTmp & "OutPreItemStatus=" & lOutPreItemStatus & ","

        strTmp = strTmp & "InventoryPkg=" & cInventoryPkg & ","
        strTmp = strTmp & "InventoryQty=" & cInventoryQty & ","
        strTmp = strTmp & "OutPreItemLength=" & cOutPreItemLength & ","
        strTmp = strTmp & "OutPreItemWidth=" & cOutPreItemWidth & ","
        strTmp = strTmp & "OutPreItemHeight=" & cOutPreItemHeight & ","
        strTmp = strTmp & "OutPreItemTolVol=" & cOutPreItemTolVol & ","
        strTmp = strTmp & "PackageName='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strTmp = strTmp & "OutPreItemVolumn=" & cOutPreItemVolumn & ","
        strTmp = strTmp & "OutPreItemNetWt=" & cOutPreItemNetWt & ","

        strTmp = strTmp & "OutPreItemWeight=" & cOutPreItemWeight & ","
        strTmp = strTmp & "OutPreItemTolWt=" & cOutPreItemTolWt & ","
        strTmp = strTmp & "OutPreItemTolNetWt=" & cOutPreItemTolNetWt & ","
        strTmp = strTmp & "OutPreItemBarCode='" & G_objService.SB_FormatSQLString(strOutPreItemBarCode) & "',"
        ' The last column has no trailing comma because the Where clause follows directly.
        strTmp = strTmp & "MTProcessID=" & lMTProcessID & ""


        strTmp = strTmp & " Where OutPreItemID=" & lOutPreItemID

        GetUpdateSQL = strTmp

    End Function

    ''' <summary>
    ''' Builds the INSERT for a new row. OutPreItemID is left out of the column list so the database
    ''' generates it; the value list must follow the column list position by position, so a new
    ''' column has to be added at the same place in both.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strTmp As String

        strTmp = "Insert Into " & "WMSOutPreItem (" & _
                "OutPreMainID," & _
                "OutMainID," & _
                "ExpressID," & _
                "BomID," & _
                "PreOutExt1ID," & _
                "PreOutExt2ID," & _
                "PreOutExt3ID," & _
                "OutPreItemTye," & _
                "OutPreItemQty," & _
                "OutPreItemPri," & _
                "OutPreItemPriCost," & _
                "OutPreItemAmount," & _
                "OutPreItemCargoNo," & _
                "OutPreItemCargoName," & _
                "OutPreItemOutQty," & _
                "OrderBillID," & _
                "HBillID," & _
                "OutPrePackageID," & _
                "OutPrePackageQty," & _
                "OutItemID," & _
                "InStockPkgQty," & _
                "InStockItemQty," & _
                "ReadyPkgQty," & _
                "ReadyItemQty," & _
                "OutPreQtyPerPackage," & _
                "OutPreItemColor," & _
                "OutPreItemCode," & _
                "OutPreItemHSCode," & _
                "OutPreItemCargoModel," & _
                "OutPreItemDesc," & _
                "OutPreItemNote," & _
                "OutPreItemStyleNo," & _
                "OutPreItemCodeNo," & _
                "OutPreItemMatch1No," & _
                "OutPreItemMatch2No," & _
                "OutPreItemMatch3No," & _
                "OutPreItemMatch4No," & _
                "OutPreItemMatch5No," & _
                "OutPreItemMatch6No," & _
                "OutPreItemMatch7No," & _
                "OutPreItemMatch1Type," & _
                "OutPreItemMatch2Type," & _
                "OutPreItemStatus," & _
                "InventoryPkg," & _
                "InventoryQty," & _
                "OutPreItemLength," & _
                "OutPreItemWidth," & _
                "OutPreItemHeight," & _
                "OutPreItemTolVol," & _
                "PackageName," & _
                "OutPreItemVolumn," & _
                "OutPreItemNetWt," & _
                "OutPreItemWeight," & _
                "OutPreItemTolWt," & _
                "OutPreItemTolNetWt," & _
                "OutPreItemBarCode," & _
                "MTProcessID" & _
                ") Values(" & lOutPreMainID & "," & _
                               lOutMainID & "," & _
                               lExpressID & "," & _
                               lBomID & "," & _
                               lPreOutExt1ID & "," & _
                               lPreOutExt2ID & "," & _
                               lPreOutExt3ID & "," & _
                               lOutPreItemTye & "," & _
                               cOutPreItemQty & "," & _
                               cOutPreItemPri & "," & _
                               cOutPreItemPriCost & "," & _
                               cOutPreItemAmount & "," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemCargoNo) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemCargoName) & "'," & _
                               cOutPreItemOutQty & "," & _
                               lOrderBillID & "," & _
                               lHBillID & "," & _
                               lOutPrePackageID & "," & _
                               cOutPrePackageQty & "," & _
                               lOutItemID & "," & _
                               cInStockPkgQty & "," & _
                               cInStockItemQty & "," & _
                               cReadyPkgQty & "," & _
                               cReadyItemQty & "," & _
                               cOutPreQtyPerPackage & "," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemColor) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemCode) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemHSCode) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemCargoModel) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemDesc) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemNote) & "'," & _
                               "'" & G_objService.SB_FormatSQLString(strOutPreItemStyleNo) & "'," & _
                                 "'" & G_objService.SB_FormatSQLString(strOutPreItemCodeNo) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch1No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch2No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch3No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch4No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch5No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch6No) & "'," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemMatch7No) & "'," & _
               lOutPreItemMatch1Type & "," & _
               lOutPreItemMatch2Type & "," & _
               lOutPreItemStatus & "," & _
                cInventoryPkg & "," & _
                cInventoryQty & "," & _
                                cOutPreItemLength & "," & _
               cOutPreItemWidth & "," & _
               cOutPreItemHeight & "," & _
               cOutPreItemTolVol & "," & _
               "'" & G_objService.SB_FormatSQLString(strPackageName) & "'," & _
               cOutPreItemVolumn & "," & _
               cOutPreItemNetWt & "," & _
               cOutPreItemWeight & "," & _
               cOutPreItemTolWt & "," & _
               cOutPreItemTolNetWt & "," & _
               "'" & G_objService.SB_FormatSQLString(strOutPreItemBarCode) & "'," & _
               lMTProcessID & ""

        ' Closes the Values list.
        strTmp = strTmp & ")"
        GetInsertSQL = strTmp

    End Function
    '==========================================================================================
    '==========================================================================================
    '其它函数过程
    '==========================================================================================
    '==========================================================================================
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resets the object to a new record: status 0, every ID to -1, numbers to 0 and strings to
        ' "", so the next SaveToDB inserts. The error text is left as it was.
        lObjStatus = 0

        lOutPreItemID = -1
        lOutPreMainID = -1
        lOutMainID = -1

        lExpressID = -1
        lBomID = -1

        lPreOutExt1ID = -1
        lPreOutExt2ID = -1
        lPreOutExt3ID = -1

        ' Type, match types and status go to 0, not -1 like the ID fields.
        lOutPreItemTye = 0
        cOutPreItemQty = 0
        cOutPreItemPri = 0
        cOutPreItemPriCost = 0
        cOutPreItemAmount = 0
        strOutPreItemCargoNo = ""
        strOutPreItemCargoName = ""

        cOutPreItemOutQty = 0
        lOrderBillID = -1
        lHBillID = -1

        lOutPrePackageID = -1
        cOutPrePackageQty = 0

        lOutItemID = -1
        cInStockPkgQty = 0
        cInStockItemQty = 0
        cReadyPkgQty = 0
        cReadyItemQty = 0
        cOutPreQtyPerPackage = 0
        strOutPreItemColor = ""
        strOutPreItemCode = ""
        strOutPreItemHSCode = ""
        strOutPreItemCargoModel = ""
        strOutPreItemDesc = ""
        strOutPreItemNote = ""
        strOutPreItemStyleNo = ""
        strOutPreItemCodeNo = ""

        strOutPreItemMatch1No = ""
        strOutPreItemMatch2No = ""
        strOutPreItemMatch3No = ""
        strOutPreItemMatch4No = ""
        strOutPreItemMatch5No = ""
        strOutPreItemMatch6No = ""
        strOutPreItemMatch7No = ""

        lOutPreItemMatch1Type = 0
        lOutPreItemMatch2Type = 0
        lOutPreItemStatus = 0

        cInventoryPkg = 0
        cInventoryQty = 0

        cOutPreItemLength = 0
        cOutPreItemWidth = 0
        cOutPreItemHeight = 0
        cOutPreItemTolVol = 0

        strPackageName = ""

        cOutPreItemVolumn = 0
        cOutPreItemNetWt = 0
        cOutPreItemWeight = 0
        cOutPreItemTolWt = 0
        cOutPreItemTolNetWt = 0
        strOutPreItemBarCode = ""
        lMTProcessID = -1

    End Sub

    Private Sub SetDefaultNew()

        ' The constructor's only step is this reset to an empty new record.
        Call ClearData(False)

    End Sub

    ''' <summary>
    ''' Called by the data setters after a value changes. Only ValidConstants moves, to
    ''' UpdateConstants; a new object stays new so its first save still inserts, and an updated or
    ''' invalid object keeps its status.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.NewConstants
            Case SysConst.SysObjStatusConstants.UpdateConstants
            Case SysConst.SysObjStatusConstants.ValidConstants
                lObjStatus = SysConst.SysObjStatusConstants.UpdateConstants
            Case SysConst.SysObjStatusConstants.InvalidConstants
        End Select
    End Sub


    ''' <summary>
    ''' Runs only on the update path. Examples: planned 10 with 12 already shipped fails the first
    ''' test; planned 10 with 11 ready fails the second; planned 10, shipped 4 and ready 10 passes.
    ''' </summary>
    Private Function SubCheckUpdate() As Boolean

        If cOutPreItemQty - cOutPreItemOutQty < 0 Then
            strErrorMsg = "预计出库的件数(" & cOutPreItemQty.ToString & ")不能小于已出库的件数(" & cOutPreItemOutQty.ToString & ")!"
            Return False
        End If

        If cReadyItemQty - cOutPreItemQty > 0 Then
            strErrorMsg = "已配PCS的件数(" & cReadyItemQty.ToString & ")不能大于订单PCS的件数(" & cOutPreItemQty.ToString & ")!"
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Looks for this line joined to its plan main where the main's OutMainID is above 0. A found
    ''' row blocks deletion; no row, including a line with no matching plan main, allows it.
    ''' </summary>
    Private Function SubCheckDelete(lKey As Integer) As Boolean

        Dim oRecordset As Recordset

        oRecordset = G_objService.DB_ExecSelectSQL("Select OutPreItemID " & _
                                           "From WMSOutPreItem,WMSOutPreMain " & _
                                           "Where " & "WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID " & _
                                                       "And WMSOutPreMain.OutMainID>0" & _
                                                       " And " & _
                                                 "(" & "WMSOutPreItem.OutPreItemID=" & lKey & ")", False)
        ' The recordset is closed on both outcomes before returning.
        If oRecordset.EOF = False Then
            oRecordset.Close()
            strErrorMsg = "出库计划已经实际出库，不可删除！"
            Return False
        End If

        oRecordset.Close()
        Return True
    End Function

    ''' <summary>
    ''' Allocates stock from a plane location for one plan line by adding a WMSOutPreItemDtl row of
    ''' type 1. It loads fresh copies of the line and its plan main from lMyOutPreItemID, so this
    ''' object's own fields are not used and only its error text changes. The quantity is limited to
    ''' what the line still needs and to what the location holds for the given in-item.
    ''' </summary>
    Public Function MakeItemAllocatePlane(lMyOutPreItemID As Integer, strLocationNo As String, lInItemID As Integer, lQty As Decimal) As Boolean
        Dim oLocation As MTLocation
        Dim oOutPreItem As WMSOutPreItem
        Dim oOutPreMain As WMSOutPreMain
        Dim oOutPreItemDtl As WMSOutPreItemDtl

        ' An empty location number fails before any database call.
        If strLocationNo.Length = 0 Then
            strErrorMsg = "库位不能为空!"
            Return False
        End If

        oLocation = New MTLocation
        oLocation.SetService(G_objService)
        If oLocation.LoadFromDB(strLocationNo) = False Then
            strErrorMsg = "装载库位错误!"
            Return False
        End If

        If oLocation.LocationType <> 1 Then '1=平面库库位
            strErrorMsg = "库位" & strLocationNo & "不是平面库库位!"
            Return False
        End If

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)

        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        If oOutPreItem.LoadFromDB(lMyOutPreItemID) = True AndAlso oOutPreMain.LoadFromDB(oOutPreItem.OutPreMainID) = True Then


            ' Customer and warehouse on the plan main must both be set, because the in-item's
            ' customer and warehouse are compared with them below.
            If oOutPreMain.PreOutCustomerNo.Length = 0 Or oOutPreMain.WareHouseNo.Length = 0 Then
                strErrorMsg = "出库计划的客户和仓库不能为空!"
                Return False
            End If

            ' A plan main already linked to an outbound record (OutMainID above 0) can no longer
            ' be allocated.
            If oOutPreMain.OutMainID > 0 Then
                strErrorMsg = "出库计划已经出库，不可配货!"
                Return False
            End If

            Dim cPltQty As Decimal
            Dim cPltPlaneQty As Decimal = 0
            Dim cYPWC As Decimal
            Dim strItemSQL As String
            Dim strSQL As String

            ' Sums earlier plane allocations for this line. They are counted separately because
            ' SubGetAllocateQty, and so ReadyItemQty, only includes rows whose PreItemType is not
            ' 1.
            strSQL = "Select SUM(PreItemDtlQty) AS PlaneAllocQty From WMSOutPreItemDtl Where PreItemType=1 and OutPreItemID=" & oOutPreItem.OutPreItemID
            Dim rsTmp As Recordset
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsTmp.EOF = False Then
                cPltPlaneQty = G_objService.SB_MyVal(rsTmp.Fields("PlaneAllocQty").Value)
            End If

            ' Remaining need, e.g. planned 100, ready 30 and plane-allocated 20 leaves 50; zero or
            ' less means nothing is left to allocate.
            cPltQty = oOutPreItem.OutPreItemQty - oOutPreItem.ReadyItemQty - cPltPlaneQty
            If cPltQty <= 0 Then
                strErrorMsg = "已经配货完成，不可重复配货!"
                Return False
            End If

            strSQL = "Select WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo " & _
                        "From WMSInItem,WMSInMain " & _
                        "Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.InItemID=" & lInItemID
            Dim rsInItem As Recordset
            rsInItem = G_objService.DB_ExecSelectSQL(strSQL, False)

            ' Customer and warehouse come from the in-item's inbound main and must match the plan
            ' main exactly after SB_MyTrim.
            If G_objService.SB_MyTrim(rsInItem.Fields("InCustomerNo").Value) <> oOutPreMain.PreOutCustomerNo Or G_objService.SB_MyTrim(rsInItem.Fields("WareHouseNo").Value) <> oOutPreMain.WareHouseNo Then
                strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                Return False
            End If

            ' Cargo, style and code numbers must match the line; the match numbers are not
            ' compared here but are passed to the stock queries below.
            If G_objService.SB_MyTrim(rsInItem.Fields("InItemCargoNo").Value) <> oOutPreItem.OutPreItemCargoNo _
               Or G_objService.SB_MyTrim(rsInItem.Fields("InItemStyleNo").Value) <> oOutPreItem.OutPreItemStyleNo _
               Or G_objService.SB_MyTrim(rsInItem.Fields("InItemCodeNo").Value) <> oOutPreItem.OutPreItemCodeNo Then
                strErrorMsg = "商品、型号或者批号不一致，不可配货!"
                Return False
            End If

            '可以配货

            strItemSQL = " And (WMSPallet.LocationNo='" & G_objService.SB_FormatSQLString(strLocationNo) & "' And WMSPalletDtl.InItemID=" & lInItemID & ")"
            Dim cPalletAllocateQty As Decimal  '设置计算量
            ' Stock of these goods, restricted by strItemSQL to pallets at this location holding
            ' this in-item. The cYPWC quantity from SubWMSGetQtyYPWCPlane for the same location
            ' and in-item is subtracted from it below.
            cPalletAllocateQty = SubWMSGetQtyStock(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strItemSQL)
            cYPWC = SubWMSGetQtyYPWCPlane(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strLocationNo, lInItemID, "")

            ' Available = cPalletAllocateQty − cYPWC; zero or less fails, naming the material
            ' through MT_GetFieldContent in the message.
            If cPalletAllocateQty - cYPWC <= 0 Then
                strErrorMsg = "商品" & G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTMaterial, oOutPreItem.OutPreItemCargoNo) & "可配库存不足，不可配货!"
                Return False
            End If

            ' Order of limits: a request above the need is cut to the need, a request of 0 or less
            ' takes the whole need, and the result is then cut to what is available. Example: need
            ' 50 and request 0 give 50; with stock 40 and cYPWC 5 the final quantity is 35.
            If lQty > cPltQty Then
                lQty = cPltQty
            End If
            If lQty <= 0 Then
                lQty = cPltQty
            End If

            If lQty > (cPalletAllocateQty - cYPWC) Then
                lQty = cPalletAllocateQty - cYPWC
            End If

            ' The detail row records the quantity in PreLocationQty and leaves PreItemDtlQty at 0;
            ' PrePalletDtlID, PreFromID and PreFixInMainID are -1, while PreFixInItemID repeats
            ' the in-item.
            oOutPreItemDtl = New WMSOutPreItemDtl
            oOutPreItemDtl.SetService(G_objService)


            oOutPreItemDtl.OutPreItemID = lMyOutPreItemID
            oOutPreItemDtl.InItemID = lInItemID
            oOutPreItemDtl.PrePalletDtlID = -1
            oOutPreItemDtl.PreItemDtlQty = 0
            oOutPreItemDtl.PreItemDtlPkgQty = 0
            oOutPreItemDtl.PreLocationNo = strLocationNo
            oOutPreItemDtl.PreLocationQty = lQty
            oOutPreItemDtl.PreItemType = 1 '配货标识：0=表示整板配货   1=表示空板配货  2=从空板中实际拿取了库存，配货到pcs  3=表示从空板中实际拿取了库存，整个库位清空
            oOutPreItemDtl.PreFromID = -1
            oOutPreItemDtl.PreFixInMainID = -1
            oOutPreItemDtl.PreFixInItemID = lInItemID
            ' No totals are recomputed after this row; it is counted through the PlaneAllocQty sum
            ' on the next call.
            If oOutPreItemDtl.SaveToDB = True Then
                Return True
            Else
                strErrorMsg = "生成平面库配货错误!" & oOutPreItemDtl.ErrorMessage
                Return False
            End If

        Else
            strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Allocates specific barcode rows of WMSInItemDtl named by a comma-separated list of
    ''' ItemDtlIDs. Every barcode is checked first and all problems collected; only when none are
    ''' found are the barcodes grouped by pallet detail, each group allocated through
    ''' MakeItemAllocatePalletDtl with one unit per barcode, and the barcode rows linked to the
    ''' line.
    ''' </summary>
    Public Function MakeItemAllocateInItemDtl(lMyOutPreItemID As Integer, strItemDtlIDs As String) As Boolean

        Dim oOutPreItem As WMSOutPreItem
        Dim oOutPreMain As WMSOutPreMain

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)

        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        If oOutPreItem.LoadFromDB(lMyOutPreItemID) = True Then
            If oOutPreMain.LoadFromDB(oOutPreItem.OutPreMainID) = True Then


                If oOutPreMain.PreOutCustomerNo.Length = 0 Or oOutPreMain.WareHouseNo.Length = 0 Then
                    strErrorMsg = "出库计划的客户和仓库不能为空!"
                    Return False
                End If

                If oOutPreMain.OutMainID > 0 Then
                    strErrorMsg = "出库计划已经出库，不可配货!"
                    Return False
                End If

                Dim cPltQty As Decimal
                Dim lPltDtl(,) As Decimal

                Dim lPltNext As Integer
                Dim lPltMax As Integer
                Dim lPosI, lPosJ As Integer

                Dim lMyOutPreItemDtlID As Integer

                ' The remaining need here subtracts only ReadyItemQty, so plane allocations of
                ' type 1 are not taken off.
                cPltQty = oOutPreItem.OutPreItemQty - oOutPreItem.ReadyItemQty
                If cPltQty <= 0 Then
                    strErrorMsg = "已经配货完成，不可重复配货!"
                    Return False
                End If

                Dim strSQL As String
                Dim strItemSQL As String = ""
                Dim rsTmp As Recordset


                ' Each list item goes through Val, so a non-numeric item becomes 0. With items 5
                ' and 7 the loop builds " OR WMSInItemDtl.ItemDtlID=5 OR
                ' WMSInItemDtl.ItemDtlID=7".
                For lPltNext = 1 To G_objService.SB_SeperateGetCount(strItemDtlIDs, ",") '检查所有的ItemDtlID，不管是否配货
                    strItemSQL = strItemSQL & " OR WMSInItemDtl.ItemDtlID=" & Val(G_objService.SB_SeperateGetItem(strItemDtlIDs, lPltNext, ","))
                Next

                ' Right drops the first three characters, the leading " OR", and the rest is
                ' wrapped in " And (...)". When no item was produced, strItemSQL stays empty and
                ' no ID filter is added.
                If strItemSQL.Length > 0 Then
                    strItemSQL = " And (" & Right(strItemSQL, strItemSQL.Length - 3) & ")"
                End If


                ' Room for 200 distinct pallet details; it is widened below to the number of
                ' barcodes found, so more pallet details than that still fit.
                ReDim lPltDtl(199, 1)
                lPltMax = 0

                strSQL = "Select WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo,InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,InItemMatch1Type,InItemMatch2Type,"
                strSQL = strSQL & " WMSInItemDtl.ItemDtlID,WMSInItemDtl.PalletDtlID,WMSInItemDtl.OutPreItemID,WMSInItemDtl.OutItemID,WMSInItemDtl.DtlBarCode "
                strSQL = strSQL & " From WMSInItemDtl,WMSPalletDtl,WMSInItem,WMSInMain"
                strSQL = strSQL & " Where WMSInItemDtl.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID "
                ' Only barcodes whose inbound main has ConfirmFlag 1 are returned, ordered by
                ' PalletDtlID so the rows of one pallet detail are next to each other for the
                ' grouping below.
                strSQL = strSQL & " And WMSInMain.ConfirmFlag=1 " & strItemSQL
                strSQL = strSQL & " Order By WMSInItemDtl.PalletDtlID"

                rsTmp = New Recordset
                ' A static, read-only cursor gives a usable RecordCount for the ReDim and allows
                ' the MoveFirst of the second pass.
                G_objService.DB_GetRecordSet(rsTmp, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
                ReDim lPltDtl(Math.Max(rsTmp.RecordCount - 1, 199), 1)
                Do Until rsTmp.EOF
                    ' Each check appends to strErrorMsg with <BR> and the loop goes on, so one
                    ' call reports every bad barcode instead of stopping at the first.
                    If G_objService.SB_MyVal(rsTmp.Fields("OutPreItemID").Value) > 0 Or G_objService.SB_MyVal(rsTmp.Fields("OutItemID").Value) > 0 Then
                        strErrorMsg = strErrorMsg & "条码" & G_objService.SB_MyTrim(rsTmp.Fields("DtlBarCode").Value) & "已配货或已出库!<BR>"
                    End If

                    If G_objService.SB_MyTrim(rsTmp.Fields("InCustomerNo").Value) <> oOutPreMain.PreOutCustomerNo Or G_objService.SB_MyTrim(rsTmp.Fields("WareHouseNo").Value) <> oOutPreMain.WareHouseNo Then
                        strErrorMsg = strErrorMsg & "条码" & G_objService.SB_MyTrim(rsTmp.Fields("DtlBarCode").Value) & "所属客户或者所属仓库不一致!<BR>"
                    End If

                    ' Only the seven match numbers are compared here; cargo, style and code
                    ' numbers are checked per pallet detail inside MakeItemAllocatePalletDtl.
                    If G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch1No").Value) <> oOutPreItem.OutPreItemMatch1No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch2No").Value) <> oOutPreItem.OutPreItemMatch2No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch3No").Value) <> oOutPreItem.OutPreItemMatch3No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch4No").Value) <> oOutPreItem.OutPreItemMatch4No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch5No").Value) <> oOutPreItem.OutPreItemMatch5No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch6No").Value) <> oOutPreItem.OutPreItemMatch6No _
                       Or G_objService.SB_MyTrim(rsTmp.Fields("InItemMatch7No").Value) <> oOutPreItem.OutPreItemMatch7No Then
                        strErrorMsg = strErrorMsg & "条码" & G_objService.SB_MyTrim(rsTmp.Fields("DtlBarCode").Value) & "商品、型号或者批号不一致!"
                    End If

                    ' Rows are counted per consecutive PalletDtlID into lPltDtl: column 0 holds
                    ' the ID and column 1 the number of barcodes. Rows for pallets 7, 7, 9 give
                    ' (7, 2) and (9, 1) with lPltMax 2.
                    If lPltMax > 0 Then '将放货物的放在统一数组中
                        If G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value) <> lPltDtl(lPltMax - 1, 0) Then
                            lPltMax = lPltMax + 1
                            lPltDtl(lPltMax - 1, 0) = G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value)
                            lPltDtl(lPltMax - 1, 1) = 1
                        Else
                            lPltDtl(lPltMax - 1, 1) = lPltDtl(lPltMax - 1, 1) + 1
                        End If
                    Else
                        lPltMax = lPltMax + 1
                        lPltDtl(lPltMax - 1, 0) = G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value)
                        lPltDtl(lPltMax - 1, 1) = 1
                    End If
                    rsTmp.MoveNext()
                Loop

                ' Any collected message stops the allocation before anything is written.
                If strErrorMsg.Length > 0 Then
                    Return False
                End If
                '执行配货

                lMyOutPreItemDtlID = -1
                strSQL = ""
                If lPltMax = 0 Then
                    strErrorMsg = "没有找到可配货的条码!"
                    Return False
                End If
                ' The second pass walks the same rows in the same order; the inner loop below
                ' takes exactly the counted number of rows for each group, keeping the recordset
                ' position in step with lPltDtl.
                rsTmp.MoveFirst()

                For lPosI = 0 To lPltMax - 1
                    ' The barcode count is the quantity and bChkInItemDtl is False, so the
                    ' whole-pallet test on bound barcodes is skipped; lMyOutPreItemDtlID comes
                    ' back ByRef as the new detail row's ID. On failure the error text of
                    ' oOutPreItem is copied here.
                    If oOutPreItem.MakeItemAllocatePalletDtl(lMyOutPreItemID, CInt(lPltDtl(lPosI, 0)), lPltDtl(lPosI, 1), -1, lMyOutPreItemDtlID, False) = True Then
                        For lPosJ = 0 To lPltDtl(lPosI, 1) - 1
                            ' One UPDATE per barcode links it to the line, its plan main and the
                            ' new detail row; the statements are joined with semicolons into one
                            ' batch.
                            strSQL = strSQL & "Update WMSInItemDtl Set OutPreItemID=" & lMyOutPreItemID & ",OutPreMainID=" & oOutPreItem.OutPreMainID & ",OutPreItemDtlID=" & lMyOutPreItemDtlID & " Where ItemDtlID=" & rsTmp.Fields("ItemDtlID").Value & ";"
                            rsTmp.MoveNext()
                        Next
                    Else
                        strErrorMsg = oOutPreItem.ErrorMessage
                        Return False
                    End If
                Next

                ' The batch runs once, after every group has been allocated.
                If strSQL.Length > 0 Then
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If

                Return True
            Else
                strErrorMsg = "装载OutPreMain数据错误!"
                Return False
            End If
        Else
            strErrorMsg = "装载OutPreItem数据错误!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Allocates from one pallet detail for a plan line. lQty is cut to the remaining need;
    ''' lFromPlanePltDtlID is passed on to WMSPalletDtl.MakeAllocate, and the ID of the created
    ''' allocation comes back through the ByRef lMyOutPreItemDtlID. At most what the pallet detail
    ''' still has free is allocated, so True can cover less than requested.
    ''' </summary>
    Public Function MakeItemAllocatePalletDtl(lMyOutPreItemID As Integer, lPalletDtlID As Integer, lQty As Decimal, Optional ByVal lFromPlanePltDtlID As Integer = -1, Optional ByRef lMyOutPreItemDtlID As Integer = -1, Optional ByRef bChkInItemDtl As Boolean = True) As Boolean

        Dim oOutPreItem As WMSOutPreItem
        Dim oOutPreMain As WMSOutPreMain
        Dim oPalletDtl As WMSPalletDtl

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)

        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        If oOutPreItem.LoadFromDB(lMyOutPreItemID) = True AndAlso oOutPreMain.LoadFromDB(oOutPreItem.OutPreMainID) = True Then

            If oOutPreMain.PreOutCustomerNo.Length = 0 Or oOutPreMain.WareHouseNo.Length = 0 Then
                strErrorMsg = "出库计划的客户和仓库不能为空!"
                Return False
            End If

            If oOutPreMain.OutMainID > 0 Then
                strErrorMsg = "出库计划已经出库，不可配货!"
                Return False
            End If


            Dim bOnlyDtl As Boolean

            Dim cPltQty As Decimal

            Dim strItemSQL As String

            cPltQty = oOutPreItem.OutPreItemQty - oOutPreItem.ReadyItemQty
            If cPltQty <= 0 Then
                strErrorMsg = "已经配货完成，不可重复配货!"
                Return False
            End If

            ' Example: planned 100 and ready 60 leave 40, so a request of 50 becomes 40.
            If lQty > cPltQty Then
                lQty = cPltQty
            End If

            '输入PltDtlID，检查数据是否与OutPreItem/OutPreMain匹配

            Dim strSQL2 As String
            Dim rsTmp As Recordset

            strSQL2 = "Select InItemBarCodeQty,WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo " &
                        "From WMSPalletDtl,WMSInItem,WMSInMain " &
                        "Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL2, False)

            ' An unknown PalletDtlID fails before any stock is read.
            If rsTmp.EOF = True Then
                strErrorMsg = "未找到PalletDtlID=" & lPalletDtlID & "，不可配货!"
                Return False
            End If

            If G_objService.SB_MyTrim(rsTmp.Fields("InCustomerNo").Value) <> oOutPreMain.PreOutCustomerNo Or G_objService.SB_MyTrim(rsTmp.Fields("WareHouseNo").Value) <> oOutPreMain.WareHouseNo Then
                strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                Return False
            End If

            If G_objService.SB_MyTrim(rsTmp.Fields("InItemCargoNo").Value) <> oOutPreItem.OutPreItemCargoNo _
               Or G_objService.SB_MyTrim(rsTmp.Fields("InItemStyleNo").Value) <> oOutPreItem.OutPreItemStyleNo _
               Or G_objService.SB_MyTrim(rsTmp.Fields("InItemCodeNo").Value) <> oOutPreItem.OutPreItemCodeNo Then
                strErrorMsg = "商品、型号或者批号不一致，不可配货!"
                Return False
            End If

            '可以配货

            strItemSQL = " And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
            bOnlyDtl = False
            Dim lInPltCount As Integer '查询是否有绑定的 序列号码：true=有绑定   false=无绑定，整板配货

            ' InItemBarCodeQty is read through SB_MyTrim and converted to Integer; above 0 means
            ' the in-item has bound serial barcodes.
            lInPltCount = G_objService.SB_MyTrim(rsTmp.Fields("InItemBarCodeQty").Value)
            ' With bound barcodes and the check on, a pallet detail can only be allocated whole:
            ' the stock found for it must equal lQty exactly, and bOnlyDtl then tells MakeAllocate
            ' so. MakeItemAllocateInItemDtl turns the check off because it allocates by barcode.
            If bChkInItemDtl = True AndAlso lInPltCount > 0 Then
                Dim cQty As Decimal
                cQty = SubWMSGetQtyStock(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strItemSQL)

                If cQty <> lQty Then
                    strErrorMsg = "托盘部分配货，请从序列号条码进行配货!"
                    Return False
                Else
                    bOnlyDtl = True
                End If
            End If


            oPalletDtl = New WMSPalletDtl
            oPalletDtl.SetService(G_objService)

            ' The allocation query is limited to this pallet detail, and only its first row is
            ' used.
            rsTmp = SubWMSGetAllocateRS(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strItemSQL, "")
            If rsTmp.EOF = False Then
                Dim cPalletAllocateQty As Decimal
                ' Free quantity = PalletInCount − AllocateQty; a negative result, such as 10 in
                ' with 12 allocated, is logged through Sys_WriteDebug and fails.
                cPalletAllocateQty = G_objService.SB_MyVal(rsTmp.Fields("PalletInCount").Value) - G_objService.SB_MyVal(rsTmp.Fields("AllocateQty").Value)

                If cPalletAllocateQty < 0 Then
                    G_objService.Sys_WriteDebug("严重错误", "PalletInCount-AllocateQty小于0， PalletDtlID=" & G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value))
                    strErrorMsg = "严重错误:PalletInCount-AllocateQty小于0， PalletDtlID=" & G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value)
                    Return False
                End If


                ' A request of 0 or less takes the whole remaining need.
                If lQty <= 0 Then
                    lQty = cPltQty
                End If

                ' With bound barcodes a request above the free quantity is an error instead of
                ' being cut down.
                If lInPltCount > 0 And lQty > cPalletAllocateQty Then
                    strErrorMsg = "配货数量错误，请检查!"
                    Return False
                End If

                ' A request at or above the free quantity allocates all of it: need 40 on a pallet
                ' detail with 30 free allocates 30 and returns True with 10 still open. A smaller
                ' request allocates exactly the request.
                If lQty >= cPalletAllocateQty Then
                    lMyOutPreItemDtlID = oPalletDtl.MakeAllocate(G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value), lMyOutPreItemID, cPalletAllocateQty, lFromPlanePltDtlID, bOnlyDtl)
                    If lMyOutPreItemDtlID > 0 Then
                        lQty = lQty - cPalletAllocateQty
                        Return True
                    Else
                        strErrorMsg = oPalletDtl.ErrorMessage
                        Return False
                    End If
                Else
                    lMyOutPreItemDtlID = oPalletDtl.MakeAllocate(G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value), lMyOutPreItemID, lQty, lFromPlanePltDtlID, bOnlyDtl)
                    If lMyOutPreItemDtlID > 0 Then
                        cPltQty = 0
                        Return True
                    Else
                        strErrorMsg = oPalletDtl.ErrorMessage
                        Return False
                    End If
                End If
            Else
                strErrorMsg = "不能匹配对应的托盘货物，不可配货!"
                Return False
            End If
        Else
            strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
            Return False
        End If

    End Function

    ''' <summary>
    ''' Allocates a plan line automatically across the pallet details returned by
    ''' SubWMSGetAllocateRS, in the order given by strOrderBy. strAttSQL is extra filter text added
    ''' to the stock and allocation queries; lType 10 further limits stock to the material's
    ''' MatLocationNo.
    ''' </summary>
    Public Function MakeItemAllocateAuto(lType As Integer, lMyOutPreItemID As Integer, strAttSQL As String, strOrderBy As String) As Boolean

        Dim oOutPreItem As WMSOutPreItem
        Dim oOutPreMain As WMSOutPreMain

        Dim strSysSQL As String
        ' Whatever text system value 20900 holds is added to the caller's filter, separated by a
        ' space.
        strSysSQL = G_objService.DB_GetSystemValue(20900)
        If strSysSQL.Length > 0 Then
            strAttSQL = strAttSQL & " " & strSysSQL
        End If

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)

        oOutPreMain = New WMSOutPreMain
        oOutPreMain.SetService(G_objService)

        If oOutPreItem.LoadFromDB(lMyOutPreItemID) = True Then
            If oOutPreMain.LoadFromDB(oOutPreItem.OutPreMainID) = True Then
                If oOutPreMain.PreOutCustomerNo.Length = 0 Or oOutPreMain.WareHouseNo.Length = 0 Then
                    strErrorMsg = "出库计划的客户和仓库不能为空!"
                    Return False
                End If

                If oOutPreMain.OutMainID > 0 Then
                    strErrorMsg = "出库计划已经出库，不可配货!"
                    Return False
                End If

                Dim cPltQty As Decimal
                Dim cPltAllocQty As Decimal  '设置已配货数量
                Dim cPalletAllocateQty As Decimal  '设置计算量
                Dim oPalletDtl As WMSPalletDtl

                Dim rsTmp As Recordset

                Dim cYPWC As Decimal
                Dim cRealStockQty As Decimal

                ' Unlike the other allocation methods, the need here comes from SubGetAllocateQty
                ' on the detail rows, not from the stored ReadyItemQty.
                cPltAllocQty = SubGetAllocateQty(lMyOutPreItemID) '应配的数量
                cPltQty = oOutPreItem.OutPreItemQty - cPltAllocQty
                ' A line already fully allocated returns True, with an error message set even
                ' though the call succeeded.
                If cPltQty <= 0 Then
                    strErrorMsg = "已经配货完成，不可重复配货!"
                    Return True
                End If


                If lType = 10 Then
                    Dim oMat As MTMaterial
                    oMat = New MTMaterial
                    oMat.SetService(G_objService)
                    ' If the material cannot be loaded, no location filter is added and allocation
                    ' goes on without one.
                    If oMat.LoadFromDB(oOutPreItem.OutPreItemCargoNo) = True Then
                        If oMat.MatLocationNo.Length > 0 Then
                            strAttSQL = strAttSQL & " And MTLocation.LocationNo='" & G_objService.SB_FormatSQLString(oMat.MatLocationNo) & "'"
                        Else
                            strErrorMsg = "商品" & oMat.MaterialNameC & "必须先设置拣货库位!"
                            Return False
                        End If

                    End If
                End If

                cRealStockQty = SubWMSGetQtyStock(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strAttSQL)
                cYPWC = SubWMSGetQtyYPWC(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, lMyOutPreItemID, "")

                ' The stock check uses the full planned quantity, not only the remaining need:
                ' planned 30 with stock 40 and cYPWC 15 fails because 30 > 25.
                If oOutPreItem.OutPreItemQty > (cRealStockQty - cYPWC) Then
                    strErrorMsg = "商品" & G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTMaterial, oOutPreItem.OutPreItemCargoNo) & "可配库存不足，不可配货!"
                    Return False
                End If

                oPalletDtl = New WMSPalletDtl
                oPalletDtl.SetService(G_objService)

                rsTmp = SubWMSGetAllocateRS(G_objService, 0, oOutPreMain.PreOutCustomerNo, oOutPreMain.WareHouseNo, oOutPreItem.OutPreItemCargoNo, oOutPreItem.OutPreItemStyleNo, oOutPreItem.OutPreItemCodeNo, oOutPreItem.OutPreItemMatch1No, oOutPreItem.OutPreItemMatch2No, oOutPreItem.OutPreItemMatch3No, oOutPreItem.OutPreItemMatch4No, oOutPreItem.OutPreItemMatch5No, oOutPreItem.OutPreItemMatch6No, oOutPreItem.OutPreItemMatch7No, oOutPreItem.OutPreItemMatch1Type, oOutPreItem.OutPreItemMatch2Type, strAttSQL, strOrderBy)
                ' Takes each pallet detail's free quantity whole while the need is at least that,
                ' then the rest of the need from the first pallet detail with more free than
                ' needed. Example: need 25 with free 10, 10, 8 takes 10, 10, then 5 from the
                ' third.
                Do Until rsTmp.EOF
                    cPalletAllocateQty = G_objService.SB_MyVal(rsTmp.Fields("PalletInCount").Value) - G_objService.SB_MyVal(rsTmp.Fields("AllocateQty").Value)

                    If cPalletAllocateQty < 0 Then
                        G_objService.Sys_WriteDebug("严重错误", "PalletInCount-AllocateQty小于0， PalletDtlID=" & G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value))
                        strErrorMsg = "严重错误:PalletInCount-AllocateQty小于0， PalletDtlID=" & G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value)
                        Return False
                    End If

                    If cPltQty >= cPalletAllocateQty Then
                        ' True is passed when the whole free quantity is taken, False for the
                        ' partial take below; success is judged by a result above 1.
                        If oPalletDtl.MakeAllocate(G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value), lMyOutPreItemID, cPalletAllocateQty, -1, True) > 1 Then   '大于1，表示分配成功!
                            cPltQty = cPltQty - cPalletAllocateQty
                            If cPltQty <= 0 Then
                                Exit Do
                            End If
                        Else
                            strErrorMsg = "WMSPalletDtl配货错误！" & oPalletDtl.ErrorMessage
                            Return False
                        End If
                    Else
                        If cPltQty <= 0 Then
                            Exit Do
                        End If
                        If oPalletDtl.MakeAllocate(G_objService.SB_MyVal(rsTmp.Fields("PalletDtlID").Value), lMyOutPreItemID, cPltQty, -1, False) > 1 Then  '大于1，表示分配成功!
                            cPltQty = 0
                            Exit Do
                        Else
                            strErrorMsg = "WMSPalletDtl配货错误！" & oPalletDtl.ErrorMessage
                            Return False
                        End If
                    End If

                    rsTmp.MoveNext()
                Loop


                ' Running out of rows with need left fails, but the pallet allocations already
                ' made are kept.
                If cPltQty > 0 Then
                    strErrorMsg = "配货没有完全成功完成，请检查!"
                    Return False
                Else
                    Return True
                End If
            Else
                strErrorMsg = "OutPreMain装载错误！ID=" & oOutPreItem.OutPreMainID
                Return False
            End If
        Else
            strErrorMsg = "OutPreItem装载错误！ID=" & lMyOutPreItemID
            Return False

        End If

    End Function


    ''' <summary>
    ''' Removes every allocation of a plan line: each WMSOutPreItemDtl row is deleted through
    ''' WMSOutPreItemDtl.Delete, barcode rows linked to the line are reset to -1, and CheckTotal
    ''' recomputes the ready quantity. It refuses when the plan main has an OutMainID above 0. Any
    ''' exception is logged through Sys_WriteDebug and turns the result into False.
    ''' </summary>
    Public Function MakeItemAllocateCancel(lMyOutPreItemID As Integer) As Boolean
        Dim strSQL As String

        ' IDs below 1 fail at once, before any query.
        If lMyOutPreItemID < 1 Then
            strErrorMsg = "OutPreItemID值无效！"
            MakeItemAllocateCancel = False
            Exit Function
        End If

        Try

            Dim oOutPreItemDtl As WMSOutPreItemDtl

            Dim rsTmp As Recordset

            strSQL = "Select WMSOutPreMain.OutMainID from WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreItem.OutPreItemID=" & lMyOutPreItemID
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            If rsTmp.EOF = False Then
                ' Only an OutMainID above 0 blocks here. A line with no matching plan row is
                ' cancelled anyway.
                If G_objService.SB_MyVal(rsTmp.Fields("OutMainID").Value) > 0 Then '已经生成了出库
                    strErrorMsg = "对应出库计划已经实际出库，不可取消配货！"
                    MakeItemAllocateCancel = False
                    Exit Function
                End If
            End If

            ' One detail object is reused for every row; ClearData before each Delete resets it.
            oOutPreItemDtl = New WMSOutPreItemDtl
            oOutPreItemDtl.SetService(G_objService)

            strSQL = "Select OutPreItemDtlID from WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID
            rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
            Do Until rsTmp.EOF
                oOutPreItemDtl.ClearData(False)
                oOutPreItemDtl.Delete(G_objService.SB_MyVal(rsTmp.Fields("OutPreItemDtlID").Value))
                rsTmp.MoveNext()
            Loop


            ' Unlinks the barcodes allocated by MakeItemAllocateInItemDtl, setting its three link
            ' columns back to -1.
            strSQL = "Update WMSInItemDtl Set OutPreItemID=-1,OutPreItemDtlID=-1,OutPreMainID=-1 Where OutPreItemID=" & lMyOutPreItemID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Runs after the deletes so the recomputed ready quantity reflects that no allocation
            ' rows remain.
            Call CheckTotal(lMyOutPreItemID)

            MakeItemAllocateCancel = True
        Catch ex As Exception
            G_objService.Sys_WriteDebug("MakeItemAllocateCancel", ex.Message)
            MakeItemAllocateCancel = False
        End Try

    End Function

    ''' <summary>
    ''' 检查汇总数量
    ''' </summary>
    Public Sub CheckTotal(lKeyID As Integer)

        Dim oTmpPreItem As WMSOutPreItem
        Dim cAllocateQty As Decimal = 0
        Dim cAllocatePkgQty As Decimal = 0

        oTmpPreItem = New WMSOutPreItem
        oTmpPreItem.SetService(G_objService)
        ' Reloads the line by ID, so calling it on any object updates the given row, not this
        ' object's fields; if the row is missing nothing is written.
        If oTmpPreItem.LoadFromDB(lKeyID) Then
            cAllocateQty = SubGetAllocateQty(lKeyID)
            Dim cPkgQty As Decimal

            ' A per-package of 0 is replaced with 1 before the piece-to-package conversion.
            cPkgQty = oTmpPreItem.OutPreQtyPerPackage
            If cPkgQty = 0 Then
                cPkgQty = 1
            End If
            cAllocatePkgQty = SubCvtPcsToPkg(G_objService, cAllocateQty, cPkgQty, -1)

            Dim strSQL As String
            ' Writes only the two ready columns directly, so the other columns and any object's
            ' status are untouched.
            strSQL = "Update WMSOutPreItem Set ReadyItemQty=" & cAllocateQty & ",ReadyPkgQty=" & cAllocatePkgQty.ToString & " Where OutPreItemID=" & lKeyID.ToString
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' More allocated than planned is logged through Sys_WriteDebug but still stored.
            If oTmpPreItem.OutPreItemQty < cAllocateQty Then
                G_objService.Sys_WriteDebug("严重错误", "OutPreItem.CheckTotal方法 OutPreItemID=" & lKeyID & " 数量出现负数！")
            End If

            ' The plan main then recomputes its own totals from its lines.
            If oTmpPreItem.OutPreMainID > 0 Then
                Dim oOutPreMain As WMSOutPreMain
                oOutPreMain = New WMSOutPreMain
                oOutPreMain.SetService(G_objService)
                oOutPreMain.CheckTotal(oTmpPreItem.OutPreMainID)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sums PreItemDtlQty over the line's detail rows except PreItemType 1, the plane rows that
    ''' MakeItemAllocatePlane creates with PreItemDtlQty 0. An aggregate without GROUP BY returns
    ''' one row in SQL, so with no matching rows the value passed to SB_MyVal is NULL.
    ''' </summary>
    Private Function SubGetAllocateQty(lOutPreItemID As Integer) As Decimal
        Dim rsItemDtl As Recordset
        Dim strSQL As String

        strSQL = "Select SUM(PreItemDtlQty) AS AllocateQty From WMSOutPreItemDtl Where PreItemType<>1 and OutPreItemID=" & lOutPreItemID
        rsItemDtl = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsItemDtl.EOF = False Then
            Return G_objService.SB_MyVal(rsItemDtl.Fields("AllocateQty").Value)

        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Logs a deleted line under Log_WMS_OutPreMain with its ID, cargo number and name, quantities,
    ''' style and code numbers, linked to its order bill and plan main. Delete passes the copy
    ''' loaded before the row was removed.
    ''' </summary>
    Private Sub SubMakeLogDelete(oOutPreItem As WMSOutPreItem)
        Dim strLogContent As String

        strLogContent = "(Delete WMSOutPreItem) -- OutPreItemID=" & Trim(oOutPreItem.OutPreItemID) & "|"

        strLogContent = strLogContent & " 货物名称=" & Trim(oOutPreItem.OutPreItemCargoNo) & "," & Trim(oOutPreItem.OutPreItemCargoName) & "|"

        strLogContent = strLogContent & " 出库PCS=" & oOutPreItem.OutPreItemQty & ",已配PCS=" & oOutPreItem.ReadyItemQty & ",货物型号=" & oOutPreItem.OutPreItemStyleNo & ",货物批号=" & oOutPreItem.OutPreItemCodeNo & "|"

        Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_OutPreMain, strLogContent, oOutPreItem.OrderBillID, -1, -1, oOutPreItem.OutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")

    End Sub

    ''' <summary>
    ''' Refreshes the plan main through WMSOutPreMain.CheckTotal and the order bill through
    ''' WMSFunMain.MakeOBLTotalQty; an ID of 0 or below, such as the -1 used for none, skips that
    ''' part.
    ''' </summary>
    Private Sub SubCheckTotal(lMyOutPreMainID As Integer, lMyOrderBillID As Integer)
        If lMyOutPreMainID > 0 Then
            Dim oOutPreMain As WMSOutPreMain
            oOutPreMain = New WMSOutPreMain
            oOutPreMain.SetService(G_objService)
            oOutPreMain.CheckTotal(lMyOutPreMainID)
        End If

        If lMyOrderBillID > 0 Then
            Dim oTmpFun As WMSFunMain
            oTmpFun = New WMSFunMain
            oTmpFun.SetService(G_objService)
            oTmpFun.MakeOBLTotalQty(False, lMyOrderBillID)
        End If
    End Sub

    ''' <summary>
    ''' Fills goods details from MTMaterial. With no cargo number it looks one up first by
    ''' OutPreItemCode against MaterialBarCode, then by OutPreItemCargoName against MaterialNameC,
    ''' only among ValidFlag 1 materials. Returns True only when a material is loaded, otherwise
    ''' False.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean

        If strOutPreItemCargoNo.Length = 0 Then
            If strOutPreItemCode.Length > 0 Then
                Dim rsTmp As Recordset
                Dim strSQL As String
                strSQL = "Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & G_objService.SB_FormatSQLString(strOutPreItemCode) & "'"
                rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If rsTmp.EOF = False Then
                    ' The first matching row is used when several materials share the value.
                    strOutPreItemCargoNo = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNo").Value)
                End If
            End If
        End If

        If strOutPreItemCargoNo.Length = 0 Then
            If strOutPreItemCargoName.Length > 0 Then
                Dim rsTmp As Recordset
                Dim strSQL As String
                strSQL = "Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & G_objService.SB_FormatSQLString(strOutPreItemCargoName) & "'"
                rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
                If rsTmp.EOF = False Then
                    strOutPreItemCargoNo = G_objService.SB_MyTrim(rsTmp.Fields("MaterialNo").Value)
                End If
            End If
        End If

        If strOutPreItemCargoNo.Length > 0 Then
            Dim oMaterial As MTMaterial
            oMaterial = New MTMaterial
            oMaterial.SetService(G_objService)
            If oMaterial.LoadFromDB(strOutPreItemCargoNo) = True Then
                ' Name, numbers, package and dimensions go through the properties and mark a
                ' loaded object changed; price, amount and totals are written to the fields
                ' directly.
                OutPreItemCargoName = oMaterial.MaterialNameC
                OutPreItemStyleNo = oMaterial.CargoStyleNo
                OutPreItemCodeNo = oMaterial.CargoCodeNo
                OutPreQtyPerPackage = oMaterial.Obj_Package.MinCount
                PackageName = oMaterial.Obj_Package.PackageStyle
                OutPreItemLength = oMaterial.Obj_Package.LenCount
                OutPreItemWidth = oMaterial.Obj_Package.WidCount
                OutPreItemHeight = oMaterial.Obj_Package.HeiCount
                OutPreItemVolumn = oMaterial.Obj_Package.VOLCount
                OutPreItemWeight = oMaterial.Obj_Package.WTCount
                OutPreItemNetWt = oMaterial.Obj_Package.NetWTCount
                cOutPreItemPri = oMaterial.Obj_Package.UnitPrice

                ' Totals use the current quantity, so OutPreItemQty should be set before this
                ' call: price 3 and quantity 20 give an amount of 60.
                cOutPreItemAmount = cOutPreItemPri * cOutPreItemQty
                cOutPreItemTolWt = cOutPreItemWeight * cOutPreItemQty
                cOutPreItemTolVol = OutPreItemVolumn * cOutPreItemQty
                MakeDefFromMaterial = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Creates and saves a separate new plan line from an in-item for lQty pieces, attached to an
    ''' order bill, a plan main or both. This object only receives error text; if the new line's
    ''' save fails, the message stays on that line and is not copied here.
    ''' </summary>
    Public Function MakeFromInItem(lMyInItemID As Integer, lQty As Decimal, lMyOrderBillID As Integer, lMyOutPreMainID As Integer) As Boolean

        Dim oInItem As WMSInItem
        Dim oOutPreItem As WMSOutPreItem

        oInItem = New WMSInItem
        oInItem.SetService(G_objService)

        oOutPreItem = New WMSOutPreItem
        oOutPreItem.SetService(G_objService)

        ' At least one of the two parent IDs must be positive.
        If lMyOrderBillID < 1 And lMyOutPreMainID < 1 Then
            strErrorMsg = "OrderBillID和OutPreMainID不能都为空!"
            Return False
        End If

        If lQty <= 0 Then
            strErrorMsg = "件数不能为空!"
            Return False
        End If

        If oInItem.LoadFromDB(lMyInItemID) = True Then
            If lMyOrderBillID > 0 Then
                oOutPreItem.OrderBillID = lMyOrderBillID
            End If
            If lMyOutPreMainID > 0 Then
                oOutPreItem.OutPreMainID = lMyOutPreMainID
            End If

            oOutPreItem.OutPreItemQty = lQty
            ' Packages are converted from pieces with the in-item's per-package quantity and ID.
            oOutPreItem.OutPrePackageQty = SubCvtPcsToPkg(G_objService, lQty, oInItem.InQtyPerPackage, lMyInItemID)

            oOutPreItem.OutPreItemColor = oInItem.InItemColor
            oOutPreItem.OutPreItemCode = oInItem.InItemCode
            oOutPreItem.OutPreItemHSCode = oInItem.InItemHSCode
            oOutPreItem.OutPreItemCargoNo = oInItem.InItemCargoNo
            oOutPreItem.OutPreItemStyleNo = oInItem.InItemStyleNo
            oOutPreItem.OutPreItemCodeNo = oInItem.InItemCodeNo

            oOutPreItem.OutPreItemMatch1No = oInItem.InItemMatch1No
            oOutPreItem.OutPreItemMatch2No = oInItem.InItemMatch2No
            oOutPreItem.OutPreItemMatch3No = oInItem.InItemMatch3No
            oOutPreItem.OutPreItemMatch4No = oInItem.InItemMatch4No
            oOutPreItem.OutPreItemMatch5No = oInItem.InItemMatch5No
            oOutPreItem.OutPreItemMatch6No = oInItem.InItemMatch6No
            oOutPreItem.OutPreItemMatch7No = oInItem.InItemMatch7No

            oOutPreItem.PackageName = oInItem.PackageName
            oOutPreItem.OutPreItemCargoName = oInItem.InItemCargoName
            oOutPreItem.OutPreItemLength = oInItem.InItemLength
            oOutPreItem.OutPreItemHeight = oInItem.InItemHeight
            oOutPreItem.OutPreItemWidth = oInItem.InItemWidth
            oOutPreItem.OutPreItemVolumn = oInItem.InItemVolumn
            oOutPreItem.OutPreItemWeight = oInItem.InItemWeight
            oOutPreItem.OutPreQtyPerPackage = oInItem.InQtyPerPackage
            oOutPreItem.OutPreItemPri = oInItem.InItemPri

            ' SubChkQty recomputes these totals with the same formulas during SaveToDB when the
            ' factors are positive.
            oOutPreItem.OutPreItemAmount = oInItem.InItemPri * oOutPreItem.OutPreItemQty
            oOutPreItem.OutPreItemTolVol = oInItem.InItemVolumn * oOutPreItem.OutPreItemQty
            oOutPreItem.OutPreItemTolWt = oInItem.InItemWeight * oOutPreItem.OutPreItemQty

            ' The new object has status 0, so SaveToDB inserts it and refreshes its plan main and
            ' order bill totals.
            Return oOutPreItem.SaveToDB

        Else
            strErrorMsg = oInItem.ErrorMessage
            Return False
        End If

    End Function

    ''' <summary>
    ''' Normalises fields before every write; SaveToDB calls it on both the insert and update paths.
    ''' </summary>
    Private Sub SubChkQty()

        If lHBillID < 1 Then
            lHBillID = -1
        End If
        If lOrderBillID < 1 Then
            lOrderBillID = -1
        End If

        If cOutPreQtyPerPackage <= 0 Then
            cOutPreQtyPerPackage = 1
        End If
        ' Example 120 × 80 × 100 = 960,000, giving 0.96. It goes through the property setter,
        ' unlike the other steps, and comes before the total-volume step so that step uses the new
        ' volume.
        If cOutPreItemLength > 0 And cOutPreItemWidth > 0 And cOutPreItemHeight > 0 Then
            OutPreItemVolumn = (cOutPreItemLength * cOutPreItemWidth * cOutPreItemHeight) / 1000000

        End If

        ' Example: price 2.5 and quantity 40 give an amount of 100.
        If cOutPreItemPri > 0 And cOutPreItemQty > 0 Then
            cOutPreItemAmount = cOutPreItemPri * cOutPreItemQty
        End If

        If cOutPreItemWeight > 0 And cOutPreItemQty > 0 Then
            cOutPreItemTolWt = cOutPreItemWeight * cOutPreItemQty
        End If

        ' Uses the volume just recomputed above when length, width and height were all set.
        If cOutPreItemVolumn > 0 And cOutPreItemQty > 0 Then
            cOutPreItemTolVol = cOutPreItemVolumn * cOutPreItemQty
        End If

    End Sub

End Class
