' Models one outbound-plan line stored in the WMSOutPreItem table and allocates stock to it.
' Property setters move the object from CLEAN to MODIFY through ChangeObjStatus, and SaveToDB uses
' that status to choose between INSERT, UPDATE or nothing, then has SubCheckTotal recount the
' header and order bill. The allocation methods reload the line and its WMSOutPreMain header,
' check owner, warehouse and cargo keys, and write WMSOutPreItemDtl rows, plus WMSOutPreItemDtlBC
' rows for barcoded goods. MakeItemAllocateCancel and CheckTotal undo and recount those rows.
' SetService must succeed first, since every query goes through g_objService.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports Fennoza.CalvoBex
Imports ADODB
''' <summary>
''' The allocation and factory methods work on freshly created instances loaded by ID, or on direct
''' queries, rather than on this instance's fields, so one object can act on any line while
''' reporting through its own ErrorMessage.
''' </summary>
Public Class WMSOutPreItem
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state read by SaveToDB: NEW means no row exists yet (insert), CLEAN means the
    ''' fields match the row, MODIFY means a setter changed a value since the last load or save. The
    ''' initializer value is replaced by vOT_NEW as soon as the constructor runs ClearData.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants = 0
    ''' <summary>
    ''' Accumulates failure text; failure paths assign or append here, and LoadFromDB and SaveToDB
    ''' add the runtime error text on their error branch. Only MakeItemAllocateInItemDtl resets it,
    ''' so a reused object may show earlier messages in front of new ones.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Primary key of the row; -1 after ClearData or CopyFromDB marks an unsaved line, and SaveToDB
    ''' fills it from the identity returned by DB_GetInsertID. It is the WHERE key of GetUpdateSQL
    ''' and the default key for LoadFromDB, CopyFromDB and Delete.
    ''' </summary>
    Private lOutPreItemID As Integer
    ''' <summary>
    ''' Parent header of the line; SaveToDB and Delete pass it to SubCheckTotal so
    ''' WMSOutPreMain.CheckTotal recounts that header whenever the ID is above zero.
    ''' </summary>
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lOutItemID As Integer
    ''' <summary>
    ''' Order bill of the line; SubChkQty turns any value below 1 into -1 before saving, and
    ''' SubCheckTotal recounts order totals only for positive values.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Read back from a snapshot on Delete so WMSRailway.CheckTotal can recount the record the
    ''' deleted line pointed to.
    ''' </summary>
    Private lRailwayID As Integer
    ''' <summary>
    ''' Normalized by SubChkQty: values below 1 are stored as -1.
    ''' </summary>
    Private lHBillID As Integer
    Private lExpressID As Integer
    Private lBomID As Integer
    Private lPreOutExt1ID As Integer
    Private lPreOutExt2ID As Integer
    Private lPreOutExt3ID As Integer
    Private lOutPreItemTye As Integer
    ''' <summary>
    ''' Planned piece count; SubCheckUpdate requires it to be at least the shipped and the allocated
    ''' counts, and the allocation methods compute the open quantity as this minus ReadyItemQty.
    ''' </summary>
    Private cOutPreItemQty As Decimal
    Private cOutPrePackageQty As Decimal
    ''' <summary>
    ''' Pieces per package; SubChkQty forces a non-positive value to 1 before saving, and
    ''' MakeDefFromMaterial divides by it to derive the package count.
    ''' </summary>
    Private cOutPreQtyPerPackage As Decimal
    Private cOutPreItemPri As Decimal
    Private cOutPreItemPriCost As Decimal
    ''' <summary>
    ''' Line value; SubChkQty recomputes it as price times quantity whenever both are positive, so a
    ''' directly set amount is overwritten on save in that case.
    ''' </summary>
    Private cOutPreItemAmount As Decimal
    Private strOutPreItemCargoNo As String
    Private strOutPreItemCargoName As String
    Private strOutPreItemStyleNo As String
    Private strOutPreItemCodeNo As String
    Private strOutPreItemMatch1No As String
    Private strOutPreItemMatch2No As String
    Private strOutPreItemMatch3No As String
    Private strOutPreItemMatch4No As String
    Private strOutPreItemMatch5No As String
    Private strOutPreItemMatch6No As String
    Private strOutPreItemMatch7No As String
    ''' <summary>
    ''' Numeric match keys passed with the seven text match numbers into every stock query of the
    ''' allocation methods.
    ''' </summary>
    Private lOutPreItemMatch1Type As Integer
    Private lOutPreItemMatch2Type As Integer
    Private lOutPreItemStatus As Integer
    Private strOutPreItemColor As String
    Private strOutPreItemCode As String
    Private strOutPreItemHSCode As String
    Private strPackageName As String
    Private strOutPreItemDesc As String
    Private cOutPreItemLength As Decimal
    Private cOutPreItemWidth As Decimal
    Private cOutPreItemHeight As Decimal
    Private cOutPreItemWeight As Decimal
    ''' <summary>
    ''' Unit volume; SubChkQty replaces it with Length*Width*Height/1000000 when all three are
    ''' positive, before deriving the total volume from it.
    ''' </summary>
    Private cOutPreItemVolumn As Decimal
    Private cOutPreItemNetWt As Decimal
    Private cOutPreItemTolWt As Decimal
    Private cOutPreItemTolVol As Decimal
    Private cOutPreItemTolNetWt As Decimal
    Private strOutPreItemNote As String
    Private cInStockItemQty As Decimal
    Private cInStockPkgQty As Decimal
    ''' <summary>
    ''' Allocated piece count; CheckTotal and MakeItemAllocateAuto overwrite the stored column with
    ''' the sum of PreItemDtlQty over the line's WMSOutPreItemDtl rows, so this field can lag the
    ''' table until the object is reloaded.
    ''' </summary>
    Private cReadyItemQty As Decimal
    Private cReadyPkgQty As Decimal
    Private cInventoryQty As Decimal
    Private cInventoryPkg As Decimal
    ''' <summary>
    ''' Besides being stored, this value becomes an extra WMSInItem.InItemCargoModel filter when
    ''' automatic allocation runs with type 5.
    ''' </summary>
    Private strOutPreItemCargoModel As String
    Private lOutPrePackageID As Integer
    ''' <summary>
    ''' Shipped piece count; CheckTotal rewrites the column as the sum of PreChkQty over the line's
    ''' detail rows.
    ''' </summary>
    Private cOutPreItemOutQty As Decimal
    Private strOutPreItemBarCode As String
    Private lMTProcessID As Integer

    ''' <summary>
    ''' Starts every instance as a NEW record with -1 IDs and zeroed values, so SaveToDB right after
    ''' filling properties inserts a row.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when its database is connected; on False g_objService is left
    ''' unchanged, so a caller that ignores the result keeps whatever service was set before.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            g_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus, so a caller can force a status, for example NEW or
    ''' CLEAN, without touching any data field.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal i As SysConst.SysObjStatusConstants)
            If Not lObjStatus = i Then
                lObjStatus = i
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike the data setters this one does not call ChangeObjStatus; changing only the key does
    ''' not make SaveToDB issue an UPDATE.
    ''' </summary>
    Public Property OutPreItemID() As Integer
        Get
            Return lOutPreItemID
        End Get
        Set(ByVal i As Integer)
            lOutPreItemID = i
        End Set
    End Property

    ''' <summary>
    ''' Setter pattern shared by the data properties below: an equal value is ignored, a different
    ''' one is stored and ChangeObjStatus moves a CLEAN object to MODIFY, so only real changes lead
    ''' to an UPDATE.
    ''' </summary>
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal i As Integer)
            If Not lOutPreMainID = i Then
                lOutPreMainID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(ByVal i As Integer)
            If Not lOutMainID = i Then
                lOutMainID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BomID() As Integer
        Get
            Return lBomID
        End Get
        Set(ByVal i As Integer)
            If Not lBomID = i Then
                lBomID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal i As Integer)
            If Not lExpressID = i Then
                lExpressID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreOutExt1ID() As Integer
        Get
            Return lPreOutExt1ID
        End Get
        Set(ByVal i As Integer)
            If Not lPreOutExt1ID = i Then
                lPreOutExt1ID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreOutExt2ID() As Integer
        Get
            Return lPreOutExt2ID
        End Get
        Set(ByVal i As Integer)
            If Not lPreOutExt2ID = i Then
                lPreOutExt2ID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreOutExt3ID() As Integer
        Get
            Return lPreOutExt3ID
        End Get
        Set(ByVal i As Integer)
            If Not lPreOutExt3ID = i Then
                lPreOutExt3ID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemTye() As Integer
        Get
            Return lOutPreItemTye
        End Get
        Set(ByVal i As Integer)
            If Not lOutPreItemTye = i Then
                lOutPreItemTye = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' Changing the planned quantity of a loaded line marks it MODIFY; SaveToDB then checks it
    ''' against OutPreItemOutQty and ReadyItemQty in SubCheckUpdate.
    ''' </summary>
    Public Property OutPreItemQty() As Decimal
        Get
            Return cOutPreItemQty
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemQty = i Then
                cOutPreItemQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemPri() As Decimal
        Get
            Return cOutPreItemPri
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemPri = i Then
                cOutPreItemPri = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemPriCost() As Decimal
        Get
            Return cOutPreItemPriCost
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemPriCost = i Then
                cOutPreItemPriCost = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemAmount() As Decimal
        Get
            Return cOutPreItemAmount
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemAmount = i Then
                cOutPreItemAmount = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCargoNo() As String
        Get
            Return strOutPreItemCargoNo
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemCargoNo = i Then
                strOutPreItemCargoNo = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCargoName() As String
        Get
            Return strOutPreItemCargoName
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemCargoName = i Then
                strOutPreItemCargoName = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemOutQty() As Decimal
        Get
            Return cOutPreItemOutQty
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemOutQty = i Then
                cOutPreItemOutQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal i As Integer)
            If Not lOrderBillID = i Then
                lOrderBillID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RailwayID() As Integer
        Get
            Return lRailwayID
        End Get
        Set(ByVal i As Integer)
            If Not lRailwayID = i Then
                lRailwayID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal i As Integer)
            If Not lHBillID = i Then
                lHBillID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPrePackageID() As Integer
        Get
            Return lOutPrePackageID
        End Get
        Set(ByVal i As Integer)
            If Not lOutPrePackageID = i Then
                lOutPrePackageID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPrePackageQty() As Decimal
        Get
            Return cOutPrePackageQty
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPrePackageQty = i Then
                cOutPrePackageQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutItemID() As Integer
        Get
            Return lOutItemID
        End Get
        Set(ByVal i As Integer)
            If Not lOutItemID = i Then
                lOutItemID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InStockPkgQty() As Decimal
        Get
            Return cInStockPkgQty
        End Get
        Set(ByVal i As Decimal)
            If Not cInStockPkgQty = i Then
                cInStockPkgQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InStockItemQty() As Decimal
        Get
            Return cInStockItemQty
        End Get
        Set(ByVal i As Decimal)
            If Not cInStockItemQty = i Then
                cInStockItemQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyPkgQty() As Decimal
        Get
            Return cReadyPkgQty
        End Get
        Set(ByVal i As Decimal)
            If Not cReadyPkgQty = i Then
                cReadyPkgQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyItemQty() As Decimal
        Get
            Return cReadyItemQty
        End Get
        Set(ByVal i As Decimal)
            If Not cReadyItemQty = i Then
                cReadyItemQty = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreQtyPerPackage() As Decimal
        Get
            Return cOutPreQtyPerPackage
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreQtyPerPackage = i Then
                cOutPreQtyPerPackage = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemColor() As String
        Get
            Return strOutPreItemColor
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemColor = i Then
                strOutPreItemColor = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemCode() As String
        Get
            Return strOutPreItemCode
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemCode = i Then
                strOutPreItemCode = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemHSCode() As String
        Get
            Return strOutPreItemHSCode
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemHSCode = i Then
                strOutPreItemHSCode = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCargoModel() As String
        Get
            Return strOutPreItemCargoModel
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemCargoModel = i Then
                strOutPreItemCargoModel = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemDesc() As String
        Get
            Return strOutPreItemDesc
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemDesc = i Then
                strOutPreItemDesc = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemNote() As String
        Get
            Return strOutPreItemNote
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemNote = i Then
                strOutPreItemNote = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemStyleNo() As String
        Get
            Return strOutPreItemStyleNo
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemStyleNo = i Then
                strOutPreItemStyleNo = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemCodeNo() As String
        Get
            Return strOutPreItemCodeNo
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemCodeNo = i Then
                strOutPreItemCodeNo = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InventoryPkg() As Decimal
        Get
            Return cInventoryPkg
        End Get
        Set(ByVal value As Decimal)
            If Not cInventoryPkg = value Then
                cInventoryPkg = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InventoryQty() As Decimal
        Get
            Return cInventoryQty
        End Get
        Set(ByVal value As Decimal)
            If Not cInventoryQty = value Then
                cInventoryQty = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemLength() As Decimal
        Get
            Return cOutPreItemLength
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemLength = i Then
                cOutPreItemLength = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemWidth() As Decimal
        Get
            Return cOutPreItemWidth
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemWidth = i Then
                cOutPreItemWidth = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemHeight() As Decimal
        Get
            Return cOutPreItemHeight
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemHeight = i Then
                cOutPreItemHeight = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemTolVol() As Decimal
        Get
            Return cOutPreItemTolVol
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemTolVol = i Then
                cOutPreItemTolVol = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PackageName() As String
        Get
            Return strPackageName
        End Get
        Set(ByVal i As String)
            If Not strPackageName = i Then
                strPackageName = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemVolumn() As Decimal
        Get
            Return cOutPreItemVolumn
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemVolumn = i Then
                cOutPreItemVolumn = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemNetWt() As Decimal
        Get
            Return cOutPreItemNetWt
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemNetWt = i Then
                cOutPreItemNetWt = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemWeight() As Decimal
        Get
            Return cOutPreItemWeight
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemWeight = i Then
                cOutPreItemWeight = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemTolWt() As Decimal
        Get
            Return cOutPreItemTolWt
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemTolWt = i Then
                cOutPreItemTolWt = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreItemTolNetWt() As Decimal
        Get
            Return cOutPreItemTolNetWt
        End Get
        Set(ByVal i As Decimal)
            If Not cOutPreItemTolNetWt = i Then
                cOutPreItemTolNetWt = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property



    Public Property OutPreItemBarCode() As String
        Get
            Return strOutPreItemBarCode
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemBarCode = i Then
                strOutPreItemBarCode = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MTProcessID() As Integer
        Get
            Return lMTProcessID
        End Get
        Set(ByVal i As Integer)
            If Not lMTProcessID = i Then
                lMTProcessID = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OutPreItemMatch1No() As String
        Get
            Return strOutPreItemMatch1No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch1No = i Then
                strOutPreItemMatch1No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch2No() As String
        Get
            Return strOutPreItemMatch2No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch2No = i Then
                strOutPreItemMatch2No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch3No() As String
        Get
            Return strOutPreItemMatch3No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch3No = i Then
                strOutPreItemMatch3No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch4No() As String
        Get
            Return strOutPreItemMatch4No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch4No = i Then
                strOutPreItemMatch4No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch5No() As String
        Get
            Return strOutPreItemMatch5No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch5No = i Then
                strOutPreItemMatch5No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch6No() As String
        Get
            Return strOutPreItemMatch6No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch6No = i Then
                strOutPreItemMatch6No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch7No() As String
        Get
            Return strOutPreItemMatch7No
        End Get
        Set(ByVal i As String)
            If Not strOutPreItemMatch7No = i Then
                strOutPreItemMatch7No = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch1Type() As Integer
        Get
            Return lOutPreItemMatch1Type
        End Get
        Set(ByVal i As Integer)
            If Not lOutPreItemMatch1Type = i Then
                lOutPreItemMatch1Type = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemMatch2Type() As Integer
        Get
            Return lOutPreItemMatch2Type
        End Get
        Set(ByVal i As Integer)
            If Not lOutPreItemMatch2Type = i Then
                lOutPreItemMatch2Type = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreItemStatus() As Integer
        Get
            Return lOutPreItemStatus
        End Get
        Set(ByVal i As Integer)
            If Not lOutPreItemStatus = i Then
                lOutPreItemStatus = i
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads one row into this instance. A negative lKey falls back to the current OutPreItemID; if
    ''' that is negative too, False is returned without touching anything. On success the key is
    ''' adopted and the status becomes CLEAN; on any failure ClearData resets the instance to a
    ''' blank NEW record, so a failed load never leaves half-filled fields.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim bReturn As Boolean = False

        '>>>Key Field
        If lKey < 0 Then
            lKey = lOutPreItemID
        End If
        If lKey < 0 Then
            Return False
        End If

        '>>>database is connected
        If g_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False both for a missing row and for a query error, and both
            ' jump to the cleanup label.
            If LoadDataFromDB(lKey) Then
                lOutPreItemID = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success; the fields now match the row, so the next real change through a
        ' setter switches the status to MODIFY.
        lObjStatus = SysConst.SysObjStatusConstants.vOT_CLEAN

        Return bReturn

' Shared by the explicit GoTo and by runtime errors caught with On Error; ErrorToString adds the
' current runtime error message, if any, after any message already set.
L1:
        Call ClearData(0)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns a stored line into a template: the values stay, but the key becomes -1 and the status
    ''' NEW, so the next SaveToDB inserts a copy instead of updating the source row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lOutPreItemID
        End If
        If lKey < 0 Then
            Return False
        End If

        ' Shortcut when the requested key is already loaded and unmodified: the fields already
        ' hold the row, so no read is needed. A MODIFY object with the same key goes through
        ' LoadFromDB instead, which discards its unsaved edits.
        If lKey = lOutPreItemID And lObjStatus = SysConst.SysObjStatusConstants.vOT_CLEAN Then
            lOutPreItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.vOT_NEW

            Return True
        End If

        ' Reloads the source row first; on failure LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lOutPreItemID = -1
            lObjStatus = SysConst.SysObjStatusConstants.vOT_NEW
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Persists according to ObjStatus: NEW inserts, MODIFY updates after SubCheckUpdate, CLEAN
    ''' writes nothing and returns True, any other status fails. Both writes first run SubChkQty to
    ''' normalize IDs and derive amount, weight and volume, and after a successful write
    ''' SubCheckTotal recounts the header and order bill.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim bReturn As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If g_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.vOT_NEW
                    ' Normalization must run before GetInsertSQL because the SQL text is built
                    ' from the fields as they stand at that moment.
                    Call SubChkQty()
                    strSQL = GetInsertSQL()
                    ' The new identity becomes this object's key; a value of zero or below is
                    ' treated as a failed insert.
                    lOutPreItemID = g_objService.DB_GetInsertID(strSQL, False)
                    If lOutPreItemID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.vOT_CLEAN
                        bReturn = True
                        ' Totals are recounted with the normalized OutPreMainID and OrderBillID,
                        ' so an order bill ID below 1 skips the order recount.
                        Call SubCheckTotal(lOutPreMainID, lOrderBillID)
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.vOT_MODIFY
                    Call SubChkQty()
                    strSQL = GetUpdateSQL
                    ' Quantity rules are checked only on the update path; a NEW line is inserted
                    ' without them. On rejection the message from SubCheckUpdate is kept and the
                    ' status stays MODIFY, so the caller can correct and save again.
                    If Not SubCheckUpdate() Then
                        Return False
                    End If
                    If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.vOT_CLEAN

                        bReturn = True
                        Call SubCheckTotal(lOutPreMainID, lOrderBillID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing to write; returning True lets callers save unconditionally after a load.
                Case SysConst.SysObjStatusConstants.vOT_CLEAN
                    bReturn = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bReturn

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes a line by key, defaulting to this object's key. It loads a snapshot of the row,
    ''' refuses when the header has shipped, cancels the line's allocations, deletes the row, then
    ''' recounts the railway record, the header and the order bill from the snapshot and writes a
    ''' log entry. Key 0 passes the first check but is rejected by the later positive-key check.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim oOP As WMSOutPreItem
        Dim strSQL As String

        On Error GoTo L1

        'Check ID
        If lKey < 0 Then
            lKey = lOutPreItemID
        End If
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False

        'Delete record from database
        If g_objService.DB_IsConnect Then
            'ID>0
            If lKey <= 0 Then
                strErrorMsg = "OutPreItemID错误!"
                Return False
            End If

            ' A separate instance is loaded so the parent IDs, railway ID and descriptive values
            ' survive the row deletion and the ClearData at the end; this object's own fields may
            ' belong to a different line.
            oOP = New WMSOutPreItem
            oOP.SetService(g_objService)
            If oOP.LoadFromDB(lKey) Then
                ' SubCheckDelete looks at the header: once it carries an OutMainID above zero the
                ' line cannot be removed, and allocations are left as they are.
                If Not SubCheckDelete(lKey) Then
                    Return False
                End If
                '>>>Cancel Allocate
                Call MakeItemAllocateCancel(lKey)

                '>>>
                strSQL = "Delete From WMSOutPreItem Where OutPreItemID= " & lKey
                If g_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    ' Recounts run only after the delete succeeded, so the removed row's
                    ' quantities are no longer counted.
                    Dim oOBL As New WMSRailway
                    oOBL.SetService(g_objService)
                    oOBL.CheckTotal(oOP.RailwayID)
                    ' No row stands behind the object any more; NEW plus the ClearData below
                    ' leaves it ready for fresh input.
                    lObjStatus = SysConst.SysObjStatusConstants.vOT_NEW
                    Delete = True
                    'Total OutPreMain
                    Call SubCheckTotal(oOP.OutPreMainID, oOP.OrderBillID)

                    'Log 
                    Call SubMakeLogDelete(oOP)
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

        ' Also reached when the snapshot load fails: then nothing is deleted, the result is still
        ' False, and this instance is cleared anyway.
        Call ClearData(0)
        Exit Function

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function


    '>>>Load Data From Database
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except OutPreItemID from the row with that key; the caller sets the
        ' key after a True result. Returns False without touching the fields when no row matches.
        Dim lRs As ADODB.Recordset


        On Error GoTo L0

        ' The key is an Integer, so only digits and a sign reach the SQL text.
        lRs = g_objService.DB_ExecSelectSQL("Select * From WMSOutPreItem Where OutPreItemID = " & lKey, False)

        If lRs.EOF Then
            LoadDataFromDB = False
            lRs.Close()
            Exit Function
        End If
        LoadDataFromDB = True

        ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim, the service's
        ' conversion helpers; the same pair is used for every recordset read in this class.
        lOutPreMainID = g_objService.SB_MyVal(lRs.Fields("OutPreMainID").Value)
        lOutMainID = g_objService.SB_MyVal(lRs.Fields("OutMainID").Value)
        lExpressID = g_objService.SB_MyVal(lRs.Fields("ExpressID").Value)
        lBomID = g_objService.SB_MyVal(lRs.Fields("BomID").Value)
        lPreOutExt1ID = g_objService.SB_MyVal(lRs.Fields("PreOutExt1ID").Value)
        lPreOutExt2ID = g_objService.SB_MyVal(lRs.Fields("PreOutExt2ID").Value)
        lPreOutExt3ID = g_objService.SB_MyVal(lRs.Fields("PreOutExt3ID").Value)
        lOutPreItemTye = g_objService.SB_MyVal(lRs.Fields("OutPreItemTye").Value)
        cOutPreItemQty = g_objService.SB_MyVal(lRs.Fields("OutPreItemQty").Value)
        cOutPreItemPri = g_objService.SB_MyVal(lRs.Fields("OutPreItemPri").Value)
        cOutPreItemPriCost = g_objService.SB_MyVal(lRs.Fields("OutPreItemPriCost").Value)
        cOutPreItemAmount = g_objService.SB_MyVal(lRs.Fields("OutPreItemAmount").Value)
        strOutPreItemCargoNo = g_objService.SB_MyTrim(lRs.Fields("OutPreItemCargoNo").Value)
        strOutPreItemCargoName = g_objService.SB_MyTrim(lRs.Fields("OutPreItemCargoName").Value)
        cOutPreItemOutQty = g_objService.SB_MyVal(lRs.Fields("OutPreItemOutQty").Value)
        lOrderBillID = g_objService.SB_MyVal(lRs.Fields("OrderBillID").Value)
        lRailwayID = g_objService.SB_MyVal(lRs.Fields("RailwayID").Value)
        lHBillID = g_objService.SB_MyVal(lRs.Fields("HBillID").Value)
        lOutPrePackageID = g_objService.SB_MyVal(lRs.Fields("OutPrePackageID").Value)
        cOutPrePackageQty = g_objService.SB_MyVal(lRs.Fields("OutPrePackageQty").Value)
        lOutItemID = g_objService.SB_MyVal(lRs.Fields("OutItemID").Value)
        cInStockPkgQty = g_objService.SB_MyVal(lRs.Fields("InStockPkgQty").Value)
        cInStockItemQty = g_objService.SB_MyVal(lRs.Fields("InStockItemQty").Value)
        cReadyPkgQty = g_objService.SB_MyVal(lRs.Fields("ReadyPkgQty").Value)
        cReadyItemQty = g_objService.SB_MyVal(lRs.Fields("ReadyItemQty").Value)
        cOutPreQtyPerPackage = g_objService.SB_MyVal(lRs.Fields("OutPreQtyPerPackage").Value)
        strOutPreItemColor = g_objService.SB_MyTrim(lRs.Fields("OutPreItemColor").Value)
        strOutPreItemCode = g_objService.SB_MyTrim(lRs.Fields("OutPreItemCode").Value)
        strOutPreItemHSCode = g_objService.SB_MyTrim(lRs.Fields("OutPreItemHSCode").Value)
        strOutPreItemCargoModel = g_objService.SB_MyTrim(lRs.Fields("OutPreItemCargoModel").Value)
        strOutPreItemDesc = g_objService.SB_MyTrim(lRs.Fields("OutPreItemDesc").Value)
        strOutPreItemNote = g_objService.SB_MyTrim(lRs.Fields("OutPreItemNote").Value)
        strOutPreItemStyleNo = g_objService.SB_MyTrim(lRs.Fields("OutPreItemStyleNo").Value)
        strOutPreItemCodeNo = g_objService.SB_MyTrim(lRs.Fields("OutPreItemCodeNo").Value)
        strOutPreItemMatch1No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch1No").Value)
        strOutPreItemMatch2No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch2No").Value)
        strOutPreItemMatch3No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch3No").Value)
        strOutPreItemMatch4No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch4No").Value)
        strOutPreItemMatch5No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch5No").Value)
        strOutPreItemMatch6No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch6No").Value)
        strOutPreItemMatch7No = g_objService.SB_MyTrim(lRs.Fields("OutPreItemMatch7No").Value)
        lOutPreItemMatch1Type = g_objService.SB_MyVal(lRs.Fields("OutPreItemMatch1Type").Value)
        lOutPreItemMatch2Type = g_objService.SB_MyVal(lRs.Fields("OutPreItemMatch2Type").Value)
        lOutPreItemStatus = g_objService.SB_MyVal(lRs.Fields("OutPreItemStatus").Value)
        cInventoryPkg = g_objService.SB_MyVal(lRs.Fields("InventoryPkg").Value)
        cInventoryQty = g_objService.SB_MyVal(lRs.Fields("InventoryQty").Value)
        cOutPreItemLength = g_objService.SB_MyVal(lRs.Fields("OutPreItemLength").Value)
        cOutPreItemWidth = g_objService.SB_MyVal(lRs.Fields("OutPreItemWidth").Value)
        cOutPreItemHeight = g_objService.SB_MyVal(lRs.Fields("OutPreItemHeight").Value)
        cOutPreItemTolVol = g_objService.SB_MyVal(lRs.Fields("OutPreItemTolVol").Value)
        strPackageName = g_objService.SB_MyTrim(lRs.Fields("PackageName").Value)
        cOutPreItemVolumn = g_objService.SB_MyVal(lRs.Fields("OutPreItemVolumn").Value)
        cOutPreItemNetWt = g_objService.SB_MyVal(lRs.Fields("OutPreItemNetWt").Value)
        cOutPreItemWeight = g_objService.SB_MyVal(lRs.Fields("OutPreItemWeight").Value)
        cOutPreItemTolWt = g_objService.SB_MyVal(lRs.Fields("OutPreItemTolWt").Value)
        cOutPreItemTolNetWt = g_objService.SB_MyVal(lRs.Fields("OutPreItemTolNetWt").Value)
        strOutPreItemBarCode = g_objService.SB_MyTrim(lRs.Fields("OutPreItemBarCode").Value)
        lMTProcessID = g_objService.SB_MyVal(lRs.Fields("MTProcessID").Value)
        ' The recordset is closed on both the empty and the filled path before returning.
        lRs.Close()
        Return LoadDataFromDB

' Runtime errors while reading fields land here; the recordset is closed only if it exists and is
' open, since the failure may have come from the query itself.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not lRs Is Nothing AndAlso lRs.State = ADODB.ObjectStateEnum.adStateOpen Then lRs.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds a full UPDATE of every column except the key, with text passed through
    ''' SB_FormatSQLString and quoted, and numbers written in their default string form. Its column
    ''' list must stay in step with GetInsertSQL and LoadDataFromDB when a column is added.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSOutPreItem Set "
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "ExpressID=" & lExpressID & ","
        strSQL = strSQL & "BomID=" & lBomID & ","
        strSQL = strSQL & "PreOutExt1ID=" & lPreOutExt1ID & ","
        strSQL = strSQL & "PreOutExt2ID=" & lPreOutExt2ID & ","
        strSQL = strSQL & "PreOutExt3ID=" & lPreOutExt3ID & ","
        strSQL = strSQL & "OutPreItemTye=" & lOutPreItemTye & ","
        strSQL = strSQL & "OutPreItemQty=" & cOutPreItemQty & ","
        strSQL = strSQL & "OutPreItemPri=" & cOutPreItemPri & ","
        strSQL = strSQL & "OutPreItemPriCost=" & cOutPreItemPriCost & ","
        strSQL = strSQL & "OutPreItemAmount=" & cOutPreItemAmount & ","
        strSQL = strSQL & "OutPreItemCargoNo='" & g_objService.SB_FormatSQLString(strOutPreItemCargoNo) & "',"
        strSQL = strSQL & "OutPreItemCargoName='" & g_objService.SB_FormatSQLString(strOutPreItemCargoName) & "',"
        strSQL = strSQL & "OutPreItemOutQty=" & cOutPreItemOutQty & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "RailwayID=" & lRailwayID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OutPrePackageID=" & lOutPrePackageID & ","
        strSQL = strSQL & "OutPrePackageQty=" & cOutPrePackageQty & ","
        strSQL = strSQL & "OutItemID=" & lOutItemID & ","
        strSQL = strSQL & "InStockPkgQty=" & cInStockPkgQty & ","
        strSQL = strSQL & "InStockItemQty=" & cInStockItemQty & ","
        strSQL = strSQL & "ReadyPkgQty=" & cReadyPkgQty & ","
        strSQL = strSQL & "ReadyItemQty=" & cReadyItemQty & ","
        strSQL = strSQL & "OutPreQtyPerPackage=" & cOutPreQtyPerPackage & ","
        strSQL = strSQL & "OutPreItemColor='" & g_objService.SB_FormatSQLString(strOutPreItemColor) & "',"
        strSQL = strSQL & "OutPreItemCode='" & g_objService.SB_FormatSQLString(strOutPreItemCode) & "',"
        strSQL = strSQL & "OutPreItemHSCode='" & g_objService.SB_FormatSQLString(strOutPreItemHSCode) & "',"
        strSQL = strSQL & "OutPreItemCargoModel='" & g_objService.SB_FormatSQLString(strOutPreItemCargoModel) & "',"
        strSQL = strSQL & "OutPreItemDesc='" & g_objService.SB_FormatSQLString(strOutPreItemDesc) & "',"
        strSQL = strSQL & "OutPreItemNote='" & g_objService.SB_FormatSQLString(strOutPreItemNote) & "',"
        strSQL = strSQL & "OutPreItemStyleNo='" & g_objService.SB_FormatSQLString(strOutPreItemStyleNo) & "',"
        strSQL = strSQL & "OutPreItemCodeNo='" & g_objService.SB_FormatSQLString(strOutPreItemCodeNo) & "',"
        strSQL = strSQL & "OutPreItemMatch1No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch1No) & "',"
        strSQL = strSQL & "OutPreItemMatch2No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch2No) & "',"
        strSQL = strSQL & "OutPreItemMatch3No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch3No) & "',"
        strSQL = strSQL & "OutPreItemMatch4No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch4No) & "',"
        strSQL = strSQL & "OutPreItemMatch5No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch5No) & "',"
        strSQL = strSQL & "OutPreItemMatch6No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch6No) & "',"
        strSQL = strSQL & "OutPreItemMatch7No='" & g_objService.SB_FormatSQLString(strOutPreItemMatch7No) & "',"
        strSQL = strSQL & "OutPreItemMatch1Type=" & lOutPreItemMatch1Type & ","
        strSQL = strSQL & "OutPreItemMatch2Type=" & lOutPreItemMatch2Type & ","
        strSQL = strSQL & "OutPreItemStatus=" & lOutPreItemStatus & ","
        strSQL = strSQL & "InventoryPkg=" & cInventoryPkg & ","
        strSQL = strSQL & "InventoryQty=" & cInventoryQty & ","
        strSQL = strSQL & "OutPreItemLength=" & cOutPreItemLength & ","
        strSQL = strSQL & "OutPreItemWidth=" & cOutPreItemWidth & ","
        strSQL = strSQL & "OutPreItemHeight=" & cOutPreItemHeight & ","
        strSQL = strSQL & "OutPreItemTolVol=" & cOutPreItemTolVol & ","
        strSQL = strSQL & "PackageName='" & g_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & "OutPreItemVolumn=" & cOutPreItemVolumn & ","
        strSQL = strSQL & "OutPreItemNetWt=" & cOutPreItemNetWt & ","
        strSQL = strSQL & "OutPreItemWeight=" & cOutPreItemWeight & ","
        strSQL = strSQL & "OutPreItemTolWt=" & cOutPreItemTolWt & ","
        strSQL = strSQL & "OutPreItemTolNetWt=" & cOutPreItemTolNetWt & ","
        strSQL = strSQL & "OutPreItemBarCode='" & g_objService.SB_FormatSQLString(strOutPreItemBarCode) & "',"
        strSQL = strSQL & "MTProcessID=" & lMTProcessID & ""
        ' The WHERE uses the in-memory key, so this is only meaningful for an object whose
        ' OutPreItemID came from a load or an insert.
        strSQL = strSQL & " Where OutPreItemID=" & lOutPreItemID

        Return strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for a new row; OutPreItemID is left out so the database assigns it and
    ''' SaveToDB reads it back through DB_GetInsertID. Column names and values are two parallel
    ''' lists, so a column added to one list needs its value at the same position in the other.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSOutPreItem ("
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "ExpressID,"
        strSQL = strSQL & "BomID,"
        strSQL = strSQL & "PreOutExt1ID,"
        strSQL = strSQL & "PreOutExt2ID,"
        strSQL = strSQL & "PreOutExt3ID,"
        strSQL = strSQL & "OutPreItemTye,"
        strSQL = strSQL & "OutPreItemQty,"
        strSQL = strSQL & "OutPreItemPri,"
        strSQL = strSQL & "OutPreItemPriCost,"
        strSQL = strSQL & "OutPreItemAmount,"
        strSQL = strSQL & "OutPreItemCargoNo,"
        strSQL = strSQL & "OutPreItemCargoName,"
        strSQL = strSQL & "OutPreItemOutQty,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "RailwayID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OutPrePackageID,"
        strSQL = strSQL & "OutPrePackageQty,"
        strSQL = strSQL & "OutItemID,"
        strSQL = strSQL & "InStockPkgQty,"
        strSQL = strSQL & "InStockItemQty,"
        strSQL = strSQL & "ReadyPkgQty,"
        strSQL = strSQL & "ReadyItemQty,"
        strSQL = strSQL & "OutPreQtyPerPackage,"
        strSQL = strSQL & "OutPreItemColor,"
        strSQL = strSQL & "OutPreItemCode,"
        strSQL = strSQL & "OutPreItemHSCode,"
        strSQL = strSQL & "OutPreItemCargoModel,"
        strSQL = strSQL & "OutPreItemDesc,"
        strSQL = strSQL & "OutPreItemNote,"
        strSQL = strSQL & "OutPreItemStyleNo,"
        strSQL = strSQL & "OutPreItemCodeNo,"
        strSQL = strSQL & "OutPreItemMatch1No,"
        strSQL = strSQL & "OutPreItemMatch2No,"
        strSQL = strSQL & "OutPreItemMatch3No,"
        strSQL = strSQL & "OutPreItemMatch4No,"
        strSQL = strSQL & "OutPreItemMatch5No,"
        strSQL = strSQL & "OutPreItemMatch6No,"
        strSQL = strSQL & "OutPreItemMatch7No,"
        strSQL = strSQL & "OutPreItemMatch1Type,"
        strSQL = strSQL & "OutPreItemMatch2Type,"
        strSQL = strSQL & "OutPreItemStatus,"
        strSQL = strSQL & "InventoryPkg,"
        strSQL = strSQL & "InventoryQty,"
        strSQL = strSQL & "OutPreItemLength,"
        strSQL = strSQL & "OutPreItemWidth,"
        strSQL = strSQL & "OutPreItemHeight,"
        strSQL = strSQL & "OutPreItemTolVol,"
        strSQL = strSQL & "PackageName,"
        strSQL = strSQL & "OutPreItemVolumn,"
        strSQL = strSQL & "OutPreItemNetWt,"
        strSQL = strSQL & "OutPreItemWeight,"
        strSQL = strSQL & "OutPreItemTolWt,"
        strSQL = strSQL & "OutPreItemTolNetWt,"
        strSQL = strSQL & "OutPreItemBarCode,"
        ' The last column, and likewise its value, carries no trailing comma; a column appended
        ' after MTProcessID needs the comma moved in both lists.
        strSQL = strSQL & "MTProcessID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lExpressID & ","
        strSQL = strSQL & lBomID & ","
        strSQL = strSQL & lPreOutExt1ID & ","
        strSQL = strSQL & lPreOutExt2ID & ","
        strSQL = strSQL & lPreOutExt3ID & ","
        strSQL = strSQL & lOutPreItemTye & ","
        strSQL = strSQL & cOutPreItemQty & ","
        strSQL = strSQL & cOutPreItemPri & ","
        strSQL = strSQL & cOutPreItemPriCost & ","
        strSQL = strSQL & cOutPreItemAmount & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemCargoNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemCargoName) & "',"
        strSQL = strSQL & cOutPreItemOutQty & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lRailwayID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOutPrePackageID & ","
        strSQL = strSQL & cOutPrePackageQty & ","
        strSQL = strSQL & lOutItemID & ","
        strSQL = strSQL & cInStockPkgQty & ","
        strSQL = strSQL & cInStockItemQty & ","
        strSQL = strSQL & cReadyPkgQty & ","
        strSQL = strSQL & cReadyItemQty & ","
        strSQL = strSQL & cOutPreQtyPerPackage & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemColor) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemHSCode) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemCargoModel) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemDesc) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemNote) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemStyleNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemCodeNo) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch1No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch2No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch3No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch4No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch5No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch6No) & "',"
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemMatch7No) & "',"
        strSQL = strSQL & lOutPreItemMatch1Type & ","
        strSQL = strSQL & lOutPreItemMatch2Type & ","
        strSQL = strSQL & lOutPreItemStatus & ","
        strSQL = strSQL & cInventoryPkg & ","
        strSQL = strSQL & cInventoryQty & ","
        strSQL = strSQL & cOutPreItemLength & ","
        strSQL = strSQL & cOutPreItemWidth & ","
        strSQL = strSQL & cOutPreItemHeight & ","
        strSQL = strSQL & cOutPreItemTolVol & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strPackageName) & "',"
        strSQL = strSQL & cOutPreItemVolumn & ","
        strSQL = strSQL & cOutPreItemNetWt & ","
        strSQL = strSQL & cOutPreItemWeight & ","
        strSQL = strSQL & cOutPreItemTolWt & ","
        strSQL = strSQL & cOutPreItemTolNetWt & ","
        strSQL = strSQL & "'" & g_objService.SB_FormatSQLString(strOutPreItemBarCode) & "',"
        strSQL = strSQL & "" & lMTProcessID & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets the instance to a blank NEW record: key, reference IDs and MTProcessID to -1,
    ''' quantities, measures, type and status codes to 0, text to empty. Fields are set directly, so
    ''' ChangeObjStatus is not triggered. Callers pass 0, which converts to False.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.vOT_NEW

        lOutPreItemID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        lExpressID = -1
        lBomID = -1
        lPreOutExt1ID = -1
        lPreOutExt2ID = -1
        lPreOutExt3ID = -1
        lOutPreItemTye = 0
        cOutPreItemQty = 0
        cOutPreItemPri = 0
        cOutPreItemPriCost = 0
        cOutPreItemAmount = 0
        strOutPreItemCargoNo = ""
        strOutPreItemCargoName = ""
        cOutPreItemOutQty = 0
        lOrderBillID = -1
        lRailwayID = -1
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

        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only CLEAN changes: it becomes MODIFY. NEW stays NEW so the object is still inserted, MODIFY
    ''' stays MODIFY, and UNAVAILABLE is never promoted by a setter. Example: after LoadFromDB,
    ''' setting OutPreItemQty from 10 to 12 gives MODIFY; setting it back to 10 leaves MODIFY.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.vOT_UNAVAILABLE
            Case SysConst.SysObjStatusConstants.vOT_CLEAN
                lObjStatus = SysConst.SysObjStatusConstants.vOT_MODIFY
            Case SysConst.SysObjStatusConstants.vOT_MODIFY
            Case SysConst.SysObjStatusConstants.vOT_NEW
        End Select
    End Sub

    ''' <summary>
    ''' Guards an update against inconsistent counts. Example: planned 10 with 12 shipped gives
    ''' 10-12 = -2 and is rejected; planned 10 with 11 allocated gives 11-10 = 1 and is rejected;
    ''' planned 10, shipped 4, allocated 10 passes.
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
    ''' Returns False when the line's header carries an OutMainID above zero. A line without a
    ''' matching header row, or whose header has no such ID, passes; the recordset is closed on both
    ''' paths.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim orsReturn As Recordset
        orsReturn = g_objService.DB_ExecSelectSQL("Select OutPreItemID From WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreMain.OutMainID>0 And (WMSOutPreItem.OutPreItemID=" & lKey & ")", False)

        If Not orsReturn.EOF Then
            orsReturn.Close()
            strErrorMsg = "出库计划已经实际出库，不可删除！"
            Return False
        End If

        orsReturn.Close()
        Return True
    End Function

    ''' <summary>
    ''' Allocates a line from one type-1 location for one inbound item. It checks the location, the
    ''' header's customer, warehouse and shipment state, the line's open quantity, that the inbound
    ''' item matches owner and cargo keys, and the free stock there; then it saves one
    ''' WMSOutPreItemDtl row of PreItemType 1 carrying the quantity as PreLocationQty.
    ''' </summary>
    Public Function MakeItemAllocatePlane(ByVal lMyOutPreItemID As Integer, ByVal strLocationNo As String, ByVal lInItemID As Integer, ByVal lQty As Decimal) As Boolean
        Dim oLCT As MTLocation
        Dim oOP As WMSOutPreItem
        Dim oOBL As WMSOutPreMain
        Dim orsInItem As ADODB.Recordset
        Dim strFilterSQL As String
        Dim strInItemSQL As String
        Dim lToDo As Decimal
        Dim lQtyTotal As Decimal
        Dim lStockTotal As Decimal
        Dim lYWCTotal As Decimal
        Dim oOPD As WMSOutPreItemDtl
        Dim strINItemSQL2 As String

        ' Checked before any database access; an empty location number fails immediately.
        If strLocationNo.Length = 0 Then
            strErrorMsg = "库位不能为空!"
            Return False
        End If
        '>>>Check Plane Location
        oLCT = New MTLocation
        oLCT.SetService(g_objService)
        If Not oLCT.LoadFromDB(strLocationNo) Then
            strErrorMsg = "装载库位错误!"
            Return False
        End If
        ' Only locations of type 1 are accepted here; pallet stock is handled by
        ' MakeItemAllocatePalletDtl and MakeItemAllocateAuto.
        If Not oLCT.LocationType = 1 Then
            strErrorMsg = "库位" & strLocationNo & "不是平面库库位!"
            Return False
        End If

        oOP = New WMSOutPreItem
        oOP.SetService(g_objService)
        oOBL = New WMSOutPreMain
        oOBL.SetService(g_objService)
        If oOP.LoadFromDB(lMyOutPreItemID) Then
            If oOBL.LoadFromDB(oOP.OutPreMainID) Then
                ' Header customer and warehouse must both be set because they key every stock
                ' query below.
                If oOBL.PreOutCustomerNo.Length = 0 Or oOBL.WareHouseNo.Length = 0 Then
                    strErrorMsg = "出库计划的客户和仓库不能为空!"
                    Return False
                End If

                ' A header with an OutMainID above zero has shipped, and no further allocation is
                ' allowed.
                If oOBL.OutMainID > 0 Then
                    strErrorMsg = "出库计划已经出库，不可配货!"
                    Return False
                End If

                '>>>Check Qty
                lQtyTotal = 0
                ' Sums the existing type-1 allocations of this line; lQtyTotal keeps 0 unless the
                ' query returns a row.
                strInItemSQL2 = "Select SUM(PreItemDtlQty) AS PlaneAllocQty From WMSOutPreItemDtl Where PreItemType=1 and OutPreItemID=" & oOP.OutPreItemID
                orsInItem = g_objService.DB_ExecSelectSQL(strInItemSQL2, False)
                If Not orsInItem.EOF Then
                    lQtyTotal = g_objService.SB_MyVal(orsInItem.Fields("PlaneAllocQty").Value)
                End If

                ' Open quantity is planned minus ReadyItemQty minus the type-1 sum. Example:
                ' planned 100, ready 30, type-1 20 gives 50; a result of 0 or less means nothing
                ' is left to allocate.
                lToDo = oOP.OutPreItemQty - oOP.ReadyItemQty - lQtyTotal
                If lToDo <= 0 Then
                    strErrorMsg = "已经配货完成，不可重复配货!"
                    Return False
                End If

                '>>>Check Customer and Warehouse Control, Cargo Control
                strInItemSQL = "Select WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo "
                strInItemSQL = strInItemSQL & "From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInItem.InItemID=" & lInItemID
                ' The inbound item must belong to the header's customer and warehouse and carry
                ' the line's cargo, style and code numbers.
                orsInItem = g_objService.DB_ExecSelectSQL(strInItemSQL, False)
                If g_objService.SB_MyTrim(orsInItem.Fields("InCustomerNo").Value) <> oOBL.PreOutCustomerNo Or _
                    g_objService.SB_MyTrim(orsInItem.Fields("WareHouseNo").Value) <> oOBL.WareHouseNo Then
                    strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                    Return False
                End If
                If g_objService.SB_MyTrim(orsInItem.Fields("InItemCargoNo").Value) <> oOP.OutPreItemCargoNo Or _
                    g_objService.SB_MyTrim(orsInItem.Fields("InItemStyleNo").Value) <> oOP.OutPreItemStyleNo Or _
                    g_objService.SB_MyTrim(orsInItem.Fields("InItemCodeNo").Value) <> oOP.OutPreItemCodeNo Then
                    strErrorMsg = "商品、型号或者批号不一致，不可配货!"
                    Return False
                End If

                '>>>
                strFilterSQL = " And (WMSPallet.LocationNo='" & Replace(strLocationNo, "'", "''") & "' And WMSPalletDtl.InItemID=" & lInItemID & ")"

                '>>>Check Curr Stock Qty
                lStockTotal = modWMSQty.SubWMSGetQtyStock(g_objService, 0, oOBL.PreOutCustomerNo, oOBL.WareHouseNo, _
                                                    oOP.OutPreItemCargoNo, oOP.OutPreItemStyleNo, oOP.OutPreItemCodeNo, _
                                                    oOP.OutPreItemMatch1No, oOP.OutPreItemMatch2No, oOP.OutPreItemMatch3No, _
                                                    oOP.OutPreItemMatch4No, oOP.OutPreItemMatch5No, oOP.OutPreItemMatch6No, oOP.OutPreItemMatch7No, _
                                                    oOP.OutPreItemMatch1Type, oOP.OutPreItemMatch2Type, strFilterSQL)
                'Pickup YPWC Qty
                lYWCTotal = modWMSQty.SubWMSGetQtyYPWCPlane(g_objService, 0, oOBL.PreOutCustomerNo, oOBL.WareHouseNo, _
                                                    oOP.OutPreItemCargoNo, oOP.OutPreItemStyleNo, oOP.OutPreItemCodeNo, _
                                                    oOP.OutPreItemMatch1No, oOP.OutPreItemMatch2No, oOP.OutPreItemMatch3No, _
                                                    oOP.OutPreItemMatch4No, oOP.OutPreItemMatch5No, oOP.OutPreItemMatch6No, oOP.OutPreItemMatch7No, _
                                                    oOP.OutPreItemMatch1Type, oOP.OutPreItemMatch2Type, strLocationNo, lInItemID, "")
                ' Free stock is the current stock for this location and inbound item minus the
                ' SubWMSGetQtyYPWCPlane quantity; nothing free means no allocation.
                If lStockTotal - lYWCTotal <= 0 Then
                    strErrorMsg = "商品" & g_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.vOT_MATERIAL, oOP.OutPreItemCargoNo) & "可配库存不足，不可配货!"
                    Return False
                End If

                ' The request is clamped to the open quantity, with 0 or less meaning all of it,
                ' then to free stock. Example: open 50, free 35, request 0 becomes 50 and then 35;
                ' a request of 20 stays 20.
                If lQty > lToDo Then
                    lQty = lToDo
                End If
                If lQty <= 0 Then
                    lQty = lToDo
                End If
                If lQty > lStockTotal - lYWCTotal Then
                    lQty = lStockTotal - lYWCTotal
                End If

                '>>>Writeback OPI
                oOPD = New WMSOutPreItemDtl
                oOPD.SetService(g_objService)
                oOPD.OutPreItemID = lMyOutPreItemID
                oOPD.InItemID = lInItemID
                oOPD.PrePalletDtlID = -1
                oOPD.PreItemDtlQty = 0
                oOPD.PreItemDtlPkgQty = 0
                oOPD.PreLocationNo = strLocationNo
                ' The quantity is recorded as PreLocationQty while PreItemDtlQty stays 0 and no
                ' pallet detail is referenced (-1).
                oOPD.PreLocationQty = lQty
                oOPD.PreItemType = 1
                oOPD.PreFromID = -1
                oOPD.PreFixInMainID = -1
                oOPD.PreFixInItemID = lInItemID
                If oOPD.SaveToDB() Then
                    Return True
                Else
                    strErrorMsg = "生成平面库配货错误!" & oOPD.ErrorMessage
                    Return False
                End If
            End If
        End If
        ' Reached when either the line or its header cannot be loaded.
        strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
        Return False
    End Function

    ''' <summary>
    ''' Allocates a line from a comma-separated list of WMSInItemDtl barcode IDs. Every selected
    ''' barcode is validated, free quantities are grouped by pallet detail, and the groups are
    ''' walked: each gets a pallet allocation through MakeItemAllocatePalletDtl with the barcode
    ''' check off, then SubAllocInItemDtl spreads that quantity over the group's barcodes, until the
    ''' open quantity is covered.
    ''' </summary>
    Public Function MakeItemAllocateInItemDtl(ByVal lMyOutPreItemID As Integer, ByVal strItemDtlIDs As String) As Boolean
        Dim oOP As New WMSOutPreItem
        oOP.SetService(g_objService)
        Dim oOBL As New WMSOutPreMain
        oOBL.SetService(g_objService)
        Dim lStockSession(,) As Decimal
        ' Cleared here because the validation loop appends messages and a non-empty text is the
        ' failure signal, both after that loop and after each SubAllocInItemDtl call.
        strErrorMsg = ""

        If oOP.LoadFromDB(lMyOutPreItemID) Then
            If oOBL.LoadFromDB(oOP.OutPreMainID) Then
                If oOBL.PreOutCustomerNo.Length = 0 Or oOBL.WareHouseNo.Length = 0 Then
                    strErrorMsg = "出库计划的客户和仓库不能为空!"
                    Return False
                End If

                If oOBL.OutMainID > 0 Then
                    strErrorMsg = "出库计划已经出库，不可配货!"
                    Return False
                End If

                Dim lToDo As Decimal
                ' Open quantity is planned minus ReadyItemQty; type-1 location allocations are not
                ' subtracted here.
                lToDo = oOP.OutPreItemQty - oOP.ReadyItemQty

                If lToDo <= 0 Then
                    strErrorMsg = "已经配货完成，不可重复配货!"
                    Return False
                End If

                Dim orsStock As ADODB.Recordset
                Dim i As Integer
                Dim strInItemSQL As String
                Dim strDtlSQL As String = ""

                Dim lItemDtlID As Integer
                ' Each ID is parsed as an integer before it enters the SQL, so one non-numeric
                ' entry fails the whole call. Example: "5,9" builds " OR WMSInItemDtl.ItemDtlID=5
                ' OR WMSInItemDtl.ItemDtlID=9".
                For i = 1 To g_objService.SB_SeperateGetCount(strItemDtlIDs, ",")
                    If Not Integer.TryParse(CStr(g_objService.SB_SeperateGetItem(strItemDtlIDs, i, ",")), lItemDtlID) Then
                        strErrorMsg = "ItemDtlID错误!"
                        Return False
                    End If
                    strDtlSQL = strDtlSQL & " OR WMSInItemDtl.ItemDtlID=" & lItemDtlID
                Next i
                ' Right with Length-3 drops the leading " OR", giving " And (
                ' WMSInItemDtl.ItemDtlID=5 OR WMSInItemDtl.ItemDtlID=9)". With an empty list the
                ' string stays empty and the query is not restricted by detail ID.
                If strDtlSQL.Length > 0 Then
                    strDtlSQL = " And (" & Microsoft.VisualBasic.Right(strDtlSQL, strDtlSQL.Length - 3) & ")"
                End If


                Dim lStockRow As Integer
                ' Column 0 holds a PalletDtlID and column 1 the free quantity summed over that
                ' pallet detail's selected barcodes.
                ReDim lStockSession(199, 1)
                lStockRow = 0

                strInItemSQL = "Select WMSInItemDtl.DtlQty,WMSInItemDtl.DtlAllocateQty,WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo,"
                strInItemSQL = strInItemSQL & "InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,InItemMatch1Type,InItemMatch2Type,"
                strInItemSQL = strInItemSQL & " WMSInItemDtl.ItemDtlID,WMSInItemDtl.PalletDtlID,WMSInItemDtl.OutPreItemID,WMSInItemDtl.OutItemID,WMSInItemDtl.DtlBarCode "
                strInItemSQL = strInItemSQL & " From WMSInItemDtl,WMSPalletDtl,WMSInItem,WMSInMain Where WMSInItemDtl.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID "
                strInItemSQL = strInItemSQL & " And WMSInMain.ConfirmFlag=1 " & strDtlSQL
                strInItemSQL = strInItemSQL & " Order By WMSInItemDtl.PalletDtlID,WMSInItemDtl.DtlBarCode"
                orsStock = New ADODB.Recordset
                ' A static cursor makes RecordCount available for sizing the array and lets
                ' MoveFirst rewind; only inbound headers with ConfirmFlag 1 contribute rows.
                g_objService.DB_GetRecordSet(orsStock, strInItemSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
                ' At least 200 rows are kept, more when the result is larger, so one group per
                ' record always fits.
                ReDim lStockSession(Math.Max(orsStock.RecordCount - 1, 199), 1)
                Do While Not orsStock.EOF
                    ' Each barcode problem (nothing free, wrong owner or warehouse, different
                    ' match numbers) appends a message ending in <BR> instead of stopping, so all
                    ' problems of the selection are reported together.
                    If g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value) <= 0 Then
                        strErrorMsg = strErrorMsg & "条码" & g_objService.SB_MyTrim(orsStock.Fields("DtlBarCode").Value) & "已无可配库存!<BR>"
                    End If
                    If g_objService.SB_MyTrim(orsStock.Fields("InCustomerNo").Value) <> oOBL.PreOutCustomerNo Or _
                            g_objService.SB_MyTrim(orsStock.Fields("WareHouseNo").Value) <> oOBL.WareHouseNo Then
                        strErrorMsg = strErrorMsg & "条码" & g_objService.SB_MyTrim(orsStock.Fields("DtlBarCode").Value) & "所属客户或者所属仓库不一致!<BR>"
                    End If

                    ' Compares the seven text match numbers with the line; the cargo, style and
                    ' code numbers fetched by the query are not compared here.
                    If g_objService.SB_MyTrim(orsStock.Fields("InItemMatch1No").Value) <> oOP.OutPreItemMatch1No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch2No").Value) <> oOP.OutPreItemMatch2No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch3No").Value) <> oOP.OutPreItemMatch3No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch4No").Value) <> oOP.OutPreItemMatch4No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch5No").Value) <> oOP.OutPreItemMatch5No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch6No").Value) <> oOP.OutPreItemMatch6No Or _
                            g_objService.SB_MyTrim(orsStock.Fields("InItemMatch7No").Value) <> oOP.OutPreItemMatch7No Then
                        strErrorMsg = strErrorMsg & "条码" & g_objService.SB_MyTrim(orsStock.Fields("DtlBarCode").Value) & "商品、型号或者批号不一致!"
                    End If

                    ' Rows arrive ordered by PalletDtlID, so a new group starts whenever the ID
                    ' differs from the last group. Example: barcodes (P7, qty 5, allocated 1),
                    ' (P7, 3, 0), (P9, 4, 0) give groups (7, 7) and (9, 4) with lStockRow 2.
                    If lStockRow > 0 Then
                        If Not (g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value) = lStockSession(lStockRow - 1, 0)) Then
                            lStockRow = lStockRow + 1
                            lStockSession(lStockRow - 1, 0) = g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value)
                            lStockSession(lStockRow - 1, 1) = g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value)
                        Else
                            lStockSession(lStockRow - 1, 1) = lStockSession(lStockRow - 1, 1) + (g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value))
                        End If
                    Else
                        lStockRow = lStockRow + 1
                        lStockSession(lStockRow - 1, 0) = g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value)
                        lStockSession(lStockRow - 1, 1) = g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value)
                    End If

                    orsStock.MoveNext()
                Loop
                ' Any message collected in the loop aborts before anything is written.
                If strErrorMsg.Length > 0 Then
                    Return False
                End If

                Dim lMyPkgQty As Decimal
                Dim lSAOutPreItemDtlID As Integer = -1
                Dim strOPIDSQL As String = ""

                ' No confirmed barcode rows matched the selection, so there is nothing to
                ' allocate.
                If lStockRow = 0 Then
                    strErrorMsg = "不能匹配对应的托盘货物，不可配货!"
                    Return False
                End If
                orsStock.MoveFirst()
                lMyPkgQty = 0
                'Allocate for each PalletDtlID
                'Start
                For i = 0 To lStockRow - 1
                    ' A group smaller than the open quantity is taken whole; otherwise only the
                    ' open quantity is taken. Example: open 10 with groups 7 and 4: the first
                    ' allocation of 7 leaves 3, the second allocates 3 and the loop ends.
                    If lToDo > lStockSession(i, 1) Then
                        ' bChkInItemDtl is False, so MakeItemAllocatePalletDtl skips its barcode
                        ' stock check and passes no key-item flag; the barcode rows are written
                        ' right after by SubAllocInItemDtl using the detail ID returned in
                        ' lSAOutPreItemDtlID.
                        If oOP.MakeItemAllocatePalletDtl(lMyOutPreItemID, CInt(lStockSession(i, 0)), lStockSession(i, 1), -1, lSAOutPreItemDtlID, False) Then
                            orsStock.MoveFirst()
                            ' SubAllocInItemDtl reports failure only through strErrorMsg, which is
                            ' why the message length is tested right after.
                            Call SubAllocInItemDtl(lSAOutPreItemDtlID, lStockSession(i, 0), lStockSession(i, 1), strDtlSQL)
                            If strErrorMsg.Length > 0 Then
                                Return False
                            End If

                            lToDo = lToDo - lStockSession(i, 1)
                        Else
                            strErrorMsg = oOP.ErrorMessage
                            Return False
                        End If
                    Else
                        If oOP.MakeItemAllocatePalletDtl(lMyOutPreItemID, CInt(lStockSession(i, 0)), lToDo, -1, lSAOutPreItemDtlID, False) Then
                            orsStock.MoveFirst()
                            Call SubAllocInItemDtl(lSAOutPreItemDtlID, lStockSession(i, 0), lToDo, strDtlSQL)
                            If strErrorMsg.Length > 0 Then
                                Return False
                            End If

                            lToDo = lToDo - lToDo
                        Else
                            strErrorMsg = oOP.ErrorMessage
                            Return False
                        End If
                    End If
                    ' Stops once the open quantity is covered; later groups stay unallocated.
                    If lToDo <= 0 Then
                        Exit For
                    End If
                Next

                If strOPIDSQL.Length > 0 Then
                    g_objService.DB_ExecUpdateSQL(strOPIDSQL, False)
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
    ''' Spreads lAllocQty over the selected barcodes of one pallet detail as WMSOutPreItemDtlBC rows
    ''' under the given detail ID. A barcode gets its full free quantity while enough remains, the
    ''' last one gets the remainder. Example: 7 over barcodes with 4 and 3 free gives 4 then 3; 5
    ''' gives 4 then 1. A failed save sets strErrorMsg and stops.
    ''' </summary>
    Private Sub SubAllocInItemDtl(ByVal lMyOutPreItemDtlID As Integer, ByVal lMyPalletDtlID As Integer, ByVal lAllocQty As Decimal, ByVal strAttSQL As String)
        Dim strInItemSQL As String
        Dim orsStock As ADODB.Recordset
        Dim oOPD As New WMSOutPreItemDtlBC
        oOPD.SetService(g_objService)
        Dim i As Integer

        strInItemSQL = "Select WMSInItemDtl.DtlQty,WMSInItemDtl.DtlAllocateQty,WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo,"
        strInItemSQL = strInItemSQL & "InItemMatch1No,InItemMatch2No,InItemMatch3No,InItemMatch4No,InItemMatch5No,InItemMatch6No,InItemMatch7No,InItemMatch1Type,InItemMatch2Type,"
        strInItemSQL = strInItemSQL & " WMSInItemDtl.ItemDtlID,WMSInItemDtl.PalletDtlID,WMSInItemDtl.OutPreItemID,WMSInItemDtl.OutItemID,WMSInItemDtl.DtlBarCode "
        strInItemSQL = strInItemSQL & " From WMSInItemDtl,WMSPalletDtl,WMSInItem,WMSInMain Where WMSInItemDtl.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID "
        strInItemSQL = strInItemSQL & " And WMSInMain.ConfirmFlag=1 And WMSInItemDtl.PalletDtlID=" & lMyPalletDtlID & strAttSQL
        strInItemSQL = strInItemSQL & " Order By WMSInItemDtl.PalletDtlID,WMSInItemDtl.DtlBarCode"
        orsStock = New ADODB.Recordset
        ' strAttSQL is the caller's ID filter, so only the selected barcodes are used; the static
        ' cursor makes RecordCount usable as the loop bound.
        g_objService.DB_GetRecordSet(orsStock, strInItemSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        If Not orsStock.EOF Then
            ' Checks that the first row belongs to the requested pallet detail before walking the
            ' rows.
            If g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value) = lMyPalletDtlID Then
                For i = 1 To orsStock.RecordCount
                    ' A barcode's free quantity is DtlQty minus DtlAllocateQty; if the remainder
                    ' covers it, the whole free quantity is taken.
                    If lAllocQty >= g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value) Then
                        oOPD.ClearData(0)
                        oOPD.InItemDtlID = g_objService.SB_MyVal(orsStock.Fields("ItemDtlID").Value)
                        oOPD.OutPreItemDtlID = lMyOutPreItemDtlID
                        oOPD.DtlBarCodeQty = g_objService.SB_MyVal(orsStock.Fields("DtlQty").Value) - g_objService.SB_MyVal(orsStock.Fields("DtlAllocateQty").Value)
                        oOPD.MakeFromType = 0
                        If oOPD.SaveToDB() Then

                        Else
                            strErrorMsg = "条码配货保存错误!" & oOPD.ErrorMessage
                            Exit Sub
                        End If
                    Else
                        ' Partial case: the remainder is smaller than this barcode's free
                        ' quantity, so only the remainder is recorded.
                        oOPD.ClearData(0)
                        oOPD.InItemDtlID = g_objService.SB_MyVal(orsStock.Fields("ItemDtlID").Value)
                        oOPD.OutPreItemDtlID = lMyOutPreItemDtlID
                        oOPD.DtlBarCodeQty = lAllocQty
                        oOPD.MakeFromType = 0
                        If oOPD.SaveToDB() Then

                        Else
                            strErrorMsg = "条码配货保存错误!" & oOPD.ErrorMessage
                            Exit Sub
                        End If
                    End If
                    ' DtlBarCodeQty holds what was just saved, so the remainder drops by exactly
                    ' that amount.
                    lAllocQty = lAllocQty - oOPD.DtlBarCodeQty
                    If lAllocQty <= 0 Then
                        Exit For
                    End If
                    orsStock.MoveNext()
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Allocates a line from one pallet detail and returns the created or extended WMSOutPreItemDtl
    ''' ID through lMyOutPreItemDtlID. The request is clamped to the open quantity, with 0 or less
    ''' meaning all open, limited by what the pallet has free. For barcoded goods a request above
    ''' the pallet's free quantity is rejected, and with bChkInItemDtl a partial pallet can be
    ''' refused by system value 21074. WMSPalletDtl.MakeAllocate writes the allocation.
    ''' </summary>
    Public Function MakeItemAllocatePalletDtl(ByVal lMyOutPreItemID As Integer, _
                                              ByVal lPalletDtlID As Integer, ByVal lQty As Decimal, _
                                              Optional ByVal lFromPlanePltDtlID As Integer = -1, _
                                              Optional ByRef lMyOutPreItemDtlID As Integer = -1, _
                                              Optional ByRef bChkInItemDtl As Boolean = True) As Boolean
        Dim oOP As New WMSOutPreItem
        oOP.SetService(g_objService)
        Dim oOBL As New WMSOutPreMain
        oOBL.SetService(g_objService)

        '>>>Load data
        If oOP.LoadFromDB(lMyOutPreItemID) Then
            If oOBL.LoadFromDB(oOP.OutPreMainID) Then
                If oOBL.PreOutCustomerNo.Length = 0 Or oOBL.WareHouseNo.Length = 0 Then
                    strErrorMsg = "出库计划的客户和仓库不能为空!"
                    Return False
                End If

                If oOBL.OutMainID > 0 Then
                    strErrorMsg = "出库计划已经出库，不可配货!"
                    Return False
                End If
                '>>>Check Qty
                Dim lToDo As Decimal = oOP.OutPreItemQty - oOP.ReadyItemQty
                If lToDo <= 0 Then
                    strErrorMsg = "已经配货完成，不可重复配货!"
                    Return False
                End If
                ' Clamping happens before any stock lookup; a request of 0 or less is replaced by
                ' the open quantity further down.
                If lQty > lToDo Then
                    lQty = lToDo
                End If


                '>>>Check Customer and Warehouse Control, Cargo Control
                Dim strPltDtlSQL As String
                Dim orsStock As ADODB.Recordset
                Dim strPCSQL As String

                ' Fetches the pallet detail's barcode count and its inbound owner and cargo keys;
                ' a missing pallet detail stops here.
                strPltDtlSQL = "Select InItemBarCodeQty,WMSInMain.InCustomerNo,WMSInMain.WareHouseNo,WMSInItem.InItemCargoNo,WMSInItem.InItemStyleNo,WMSInItem.InItemCodeNo "
                strPltDtlSQL = strPltDtlSQL & "From WMSPalletDtl,WMSInItem,WMSInMain Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And WMSPalletDtl.PalletDtlID=" & lPalletDtlID
                orsStock = g_objService.DB_ExecSelectSQL(strPltDtlSQL, False)
                If orsStock.EOF Then
                    strErrorMsg = "未找到PalletDtlID=" & lPalletDtlID & "，不可配货!"
                    Return False
                End If
                If g_objService.SB_MyTrim(orsStock.Fields("InCustomerNo").Value) <> oOBL.PreOutCustomerNo Or _
                    g_objService.SB_MyTrim(orsStock.Fields("WareHouseNo").Value) <> oOBL.WareHouseNo Then

                    strErrorMsg = "所属客户或者所属仓库不一致，不可配货!"
                    Return False
                End If
                If g_objService.SB_MyTrim(orsStock.Fields("InItemCargoNo").Value) <> oOP.OutPreItemCargoNo Or _
                    g_objService.SB_MyTrim(orsStock.Fields("InItemStyleNo").Value) <> oOP.OutPreItemStyleNo Or _
                    g_objService.SB_MyTrim(orsStock.Fields("InItemCodeNo").Value) <> oOP.OutPreItemCodeNo Then
                    strErrorMsg = "商品、型号或者批号不一致，不可配货!"
                    Return False
                End If


                ' Only when system value 21005 is 1: if the header's order bill has SectionNo
                ' "016", WMSOutPreMain.SubMakeCargoControlByCustomer must approve the customer and
                ' header quantity before allocation goes on. No order bill row, or another
                ' section, skips the check.
                If (g_objService.SB_MyVal(g_objService.DB_GetSystemValue(21005))) = 1 Then
                    Dim strSection As String
                    Dim strRSSQL As String
                    Dim rsSection As ADODB.Recordset

                    strRSSQL = "Select SvcOrderBill.SectionNo From WMSOutPreMain,SvcOrderBill Where WMSOutPreMain.OrderBillID=SvcOrderBill.OrderBillID And WMSOutPreMain.OutPreMainID=" & oOBL.OutPreMainID
                    strSection = ""
                    rsSection = g_objService.DB_ExecSelectSQL(strRSSQL, False)
                    If Not rsSection.EOF Then
                        strSection = g_objService.SB_MyTrim(rsSection.Fields("SectionNo").Value)

                        If strSection = "016" Then
                            If Not oOBL.SubMakeCargoControlByCustomer(oOBL.PreOutCustomerNo, oOBL.OutPreMainQuantity) Then
                                strErrorMsg = "此客户可配量小于安全库存量，不可配货！"
                                Return False
                            End If
                        End If
                    End If
                End If

                ' One filter serves both the stock total and the allocation recordset: this pallet
                ' detail only, and only inbound items with InItemMatch1Type 0.
                strPCSQL = " And WMSInItem.InItemMatch1Type=0 And WMSPalletDtl.PalletDtlID=" & lPalletDtlID

                Dim bKeyItem As Boolean
                Dim lMyInItemQty As Integer
                Dim lStockTotal As Decimal
                bKeyItem = False
                'Check Cargo Control for Key Item
                lMyInItemQty = CInt(g_objService.SB_MyTrim(orsStock.Fields("InItemBarCodeQty").Value))


                'Check Pallet Qty
                If bChkInItemDtl Then
                    ' Barcoded goods only: the current stock of this pallet detail is compared to
                    ' the request. A difference is a partial pallet, refused when system value
                    ' 21074 is 1; otherwise, within this branch, the allocation is flagged as a
                    ' key item.
                    If lMyInItemQty > 0 Then
                        lStockTotal = modWMSQty.SubWMSGetQtyStock(g_objService, 0, oOBL.PreOutCustomerNo, oOBL.WareHouseNo, _
                                                   oOP.OutPreItemCargoNo, oOP.OutPreItemStyleNo, oOP.OutPreItemCodeNo, _
                                                   oOP.OutPreItemMatch1No, oOP.OutPreItemMatch2No, oOP.OutPreItemMatch3No, _
                                                   oOP.OutPreItemMatch4No, oOP.OutPreItemMatch5No, oOP.OutPreItemMatch6No, oOP.OutPreItemMatch7No, _
                                                   oOP.OutPreItemMatch1Type, oOP.OutPreItemMatch2Type, strPCSQL)
                        If Not lStockTotal = lQty Then
                            If (g_objService.SB_MyVal(g_objService.DB_GetSystemValue(21074))) = 1 Then
                                strErrorMsg = "托盘部分配货，请从序列号条码进行配货!"
                                Return False
                            End If
                            bKeyItem = True
                        Else
                            bKeyItem = True
                        End If
                    End If
                End If

                '>>>Get PalletDtl
                Dim oPltDtl As New WMSPalletDtl
                oPltDtl.SetService(g_objService)

                Dim lPltQty As Decimal
                ' Allocation recordset for the same filter; only its first row is used, since the
                ' filter names a single pallet detail.
                orsStock = modWMSQty.SubWMSGetAllocateRS(g_objService, 0, oOBL.PreOutCustomerNo, oOBL.WareHouseNo, _
                                                               oOP.OutPreItemCargoNo, oOP.OutPreItemStyleNo, oOP.OutPreItemCodeNo, _
                                                               oOP.OutPreItemMatch1No, oOP.OutPreItemMatch2No, oOP.OutPreItemMatch3No, _
                                                               oOP.OutPreItemMatch4No, oOP.OutPreItemMatch5No, oOP.OutPreItemMatch6No, oOP.OutPreItemMatch7No, _
                                                               oOP.OutPreItemMatch1Type, oOP.OutPreItemMatch2Type, _
                                                               strPCSQL, "")

                If Not orsStock.EOF Then
                    ' Free quantity on the pallet is PalletInCount minus AllocateQty; a negative
                    ' value means inconsistent counters, which is logged through Sys_WriteDebug
                    ' and stops the call.
                    lPltQty = g_objService.SB_MyVal(orsStock.Fields("PalletInCount").Value) - g_objService.SB_MyVal(orsStock.Fields("AllocateQty").Value)
                    If lPltQty < 0 Then
                        g_objService.Sys_WriteDebug("严重错误", "PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value))
                        strErrorMsg = "严重错误:PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value)
                        Return False
                    End If

                    If lQty <= 0 Then
                        lQty = lToDo
                    End If
                    ' For barcoded goods the request must fit into the pallet's free quantity;
                    ' other requests above it are cut to the free quantity by the branch below.
                    If lMyInItemQty > 0 Then
                        If lQty > lPltQty Then
                            strErrorMsg = "配货数量错误，请检查!"
                            Return False
                        End If
                    End If

                    ' Example: free 12, request 20 allocates 12; request 5 allocates 5.
                    ' MakeAllocate returns the detail ID, and 0 or less is a failure whose message
                    ' comes from WMSPalletDtl.
                    If lQty >= lPltQty Then
                        lMyOutPreItemDtlID = oPltDtl.MakeAllocate(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, lPltQty, lFromPlanePltDtlID, bKeyItem)
                        If lMyOutPreItemDtlID > 0 Then
                            lQty = lQty - lPltQty
                            Return True
                        Else
                            strErrorMsg = oPltDtl.ErrorMessage
                            Return False
                        End If
                    Else
                        lMyOutPreItemDtlID = oPltDtl.MakeAllocate(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, lQty, lFromPlanePltDtlID, bKeyItem)
                        If lMyOutPreItemDtlID > 0 Then
                            lToDo = 0
                            Return True
                        Else
                            strErrorMsg = oPltDtl.ErrorMessage
                            Return False
                        End If
                    End If
                Else
                    strErrorMsg = "不能匹配对应的托盘货物，不可配货!"
                    Return False
                End If
            End If
        End If
        strErrorMsg = "装载OutPreItem或者OutPreMain数据错误!"
        Return False
    End Function

    ''' <summary>
    ''' Public entry to automatic allocation. After SubMakeItemAllocateAuto, successful or not, one
    ''' batch recounts what the allocation may have changed: AllocateQty of the pallet details
    ''' referenced by this line's details, InItemAllocateQty of the inbound items on those pallets,
    ''' and this line's ReadyItemQty. The inner result is returned unchanged.
    ''' </summary>
    Public Function MakeItemAllocateAuto(ByVal lType As Integer, ByVal lMyOutPreItemID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean
        Dim bReturn As Boolean
        bReturn = SubMakeItemAllocateAuto(lType, lMyOutPreItemID, strAttSQL, strOrderBy)

        Dim strSQL As String
        ' A pallet detail's AllocateQty becomes the sum of PreItemDtlQty over all detail rows
        ' pointing to it whose line and header rows still exist; ISNULL gives 0 when none remain.
        strSQL = "Update WMSPalletDtl Set AllocateQty=(Select ISNULL(SUM(PreItemDtlQty),0) AS AllocateQty From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID and WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID))"
        strSQL = strSQL & " Where WMSPalletDtl.PalletDtlID IN(Select Distinct PrePalletDtlID From WMSOutPreItemDtl Where OutPreItemID=" & lMyOutPreItemID & ");"

        ' Inbound item totals count only pallet allocations (PreItemType 0); type-1 location rows
        ' are excluded.
        strSQL = strSQL & "Update WMSInItem Set "
        strSQL = strSQL & "InItemAllocateQty=(Select ISNULL(SUM(PreItemDtlQty),0) AS AllocateQty From WMSOutPreItemDtl,WMSOutPreItem,WMSOutPreMain Where WMSOutPreItemDtl.PreItemType=0 And " & _
                            "WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID And WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItemDtl.InItemID=WMSInItem.InItemID))"
        strSQL = strSQL & " Where WMSInItem.InItemID IN(Select Distinct WMSPalletDtl.InItemID From WMSOutPreItemDtl,WMSPalletDtl Where WMSOutPreItemDtl.PrePalletDtlID=WMSPalletDtl.PalletDtlID And WMSOutPreItemDtl.OutPreItemID=" & lMyOutPreItemID & ");"

        ' ReadyItemQty counts every detail row of the line regardless of type, the same rule
        ' CheckTotal uses.
        strSQL = strSQL & "Update WMSOutPreItem Set "
        strSQL = strSQL & " ReadyItemQty=(Select ISNULL(SUM(PreItemDtlQty),0) from WMSOutPreItemDtl Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID)"
        strSQL = strSQL & " Where OutPreItemID=" & lMyOutPreItemID.ToString
        g_objService.DB_ExecUpdateSQL(strSQL, False)
        Return bReturn
    End Function

    ''' <summary>
    ''' Allocates the open part of a line across pallets in strOrderBy order, narrowed by strAttSQL,
    ''' system value 20900, the material's pick location (lType 10) or the cargo model (lType 5).
    ''' Non-barcoded pallets yield SQL that is batched and run together; barcoded pallets are
    ''' written at once through SubMakeAllocateWithItemDtl. An existing detail row for the same
    ''' pallet is extended rather than duplicated.
    ''' </summary>
    Private Function SubMakeItemAllocateAuto(ByVal lType As Integer, ByVal lMyOutPreItemID As Integer, ByVal strAttSQL As String, ByVal strOrderBy As String) As Boolean
        Dim lOutMainID As Integer
        Dim strWareHouseNo As String
        Dim strCustomerNo As String
        Dim strCargoNo As String
        Dim strCargoStyleNo As String
        Dim strCargoCodeNo As String
        Dim strMatch1No As String
        Dim strMatch2No As String
        Dim strMatch3No As String
        Dim strMatch4No As String
        Dim strMatch5No As String
        Dim strMatch6No As String
        Dim strMatch7No As String
        Dim lMatch1Type As Integer
        Dim lMatch2Type As Integer
        Dim strItemMatchSQL As String
        Dim strF4SQL As String
        Dim bKeyItem As Boolean
        Dim orsStock As ADODB.Recordset
        Dim lStockTotal As Decimal
        Dim lYWCTotal As Decimal

        Dim oOPD As WMSOutPreItemDtl
        Dim lToDo As Decimal
        Dim orsAllocate As ADODB.Recordset
        Dim strOPISQL As String

        Dim oPltDtl As WMSPalletDtl
        Dim cPltQty As Decimal
        Dim lPltQty As Decimal

        Dim strBarCodeAlloc As String


        ' A non-empty system value 20900 is appended as extra SQL to every stock filter of this
        ' run.
        strBarCodeAlloc = g_objService.DB_GetSystemValue(20900)
        If strBarCodeAlloc.Length > 0 Then
            strAttSQL = strAttSQL & " " & strBarCodeAlloc
        End If



        lOutMainID = -1
        strWareHouseNo = ""
        strCustomerNo = ""
        strCargoNo = ""
        strCargoStyleNo = ""
        strCargoCodeNo = ""
        strMatch1No = ""
        strMatch2No = ""
        strMatch3No = ""
        strMatch4No = ""
        strMatch5No = ""
        strMatch6No = ""
        strMatch7No = ""
        lMatch1Type = 0
        lMatch2Type = 0
        strItemMatchSQL = ""

        '>>>Get OutPreItem Info
        strF4SQL = "Select WMSOutPreItem.*,WareHouseNo,PreOutCustomerNo,WMSOutPreMain.OutMainID From WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And (WMSOutPreItem.OutPreItemID=" & lMyOutPreItemID & ")"
        ' One query reads the line together with its header's warehouse, customer and shipment ID,
        ' so no object loads are needed.
        orsStock = g_objService.DB_ExecSelectSQL(strF4SQL, False)
        If Not orsStock.EOF Then
            strWareHouseNo = g_objService.SB_MyTrim(orsStock.Fields("WareHouseNo").Value)
            strCustomerNo = g_objService.SB_MyTrim(orsStock.Fields("PreOutCustomerNo").Value)
            lOutMainID = g_objService.SB_MyVal(orsStock.Fields("OutMainID").Value)
            strCargoNo = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemCargoNo").Value)
            strCargoStyleNo = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemStyleNo").Value)
            strCargoCodeNo = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemCodeNo").Value)
            strMatch1No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch1No").Value)
            strMatch2No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch2No").Value)
            strMatch3No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch3No").Value)
            strMatch4No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch4No").Value)
            strMatch5No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch5No").Value)
            strMatch6No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch6No").Value)
            strMatch7No = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemMatch7No").Value)
            lMatch1Type = g_objService.SB_MyVal(orsStock.Fields("OutPreItemMatch1Type").Value)
            lMatch2Type = g_objService.SB_MyVal(orsStock.Fields("OutPreItemMatch2Type").Value)
            ' The cargo model is kept here as the value for the lType 5 filter.
            strItemMatchSQL = g_objService.SB_MyTrim(orsStock.Fields("OutPreItemCargoModel").Value)

            '>>>Check Customer and Warehouse Control, Cargo Control
            If strCustomerNo.Length = 0 Or strWareHouseNo.Length = 0 Then
                strErrorMsg = "出库计划的客户和仓库不能为空!"
                Return False
            End If

            If lOutMainID > 0 Then
                strErrorMsg = "已经出库，不可配货!"
                Return False
            End If

            '>>>Check ToDo Qty
            lToDo = 0

            ' lToDo here holds the quantity already allocated from pallets (PreItemType other than
            ' 1); the recordset is kept to find existing detail rows per pallet later.
            orsAllocate = SubGetAllocateRs(lMyOutPreItemID)
            If Not orsAllocate.EOF Then
                lToDo = SubGetAllocateQty(orsAllocate)
            End If

            ' cPltQty is the quantity still to allocate. Example: planned 50 with 30 already
            ' allocated leaves 20.
            cPltQty = g_objService.SB_MyVal(orsStock.Fields("OutPreItemQty").Value) - lToDo

            ' A fully allocated line counts as success, although the message is still set.
            If cPltQty <= 0 Then
                strErrorMsg = "已经配货完成，不可重复配货!"
                Return True
            End If

            'if From MTLocation 
            If lType = 10 Then
                ' For lType 10 stock is limited to the material's pick location, and a material
                ' without one fails; if the material does not load, no location filter is added.
                Dim oMat As New MTMaterial
                oMat.SetService(g_objService)
                If oMat.LoadFromDB(g_objService.SB_MyTrim(orsStock.Fields("OutPreItemCargoNo").Value)) Then
                    If oMat.MatLocationNo.Length > 0 Then
                        strAttSQL = strAttSQL & " And MTLocation.LocationNo='" & Replace(oMat.MatLocationNo, "'", "''") & "'"
                    Else
                        strErrorMsg = "商品" & oMat.MaterialNameC & "必须先设置拣货库位!"
                        Return False
                    End If
                End If
            End If

            ' For lType 5 only inbound items with the same cargo model qualify; an empty model
            ' adds no filter.
            If lType = 5 Then
                If strItemMatchSQL.Length > 0 Then
                    strAttSQL = strAttSQL & " And WMSInItem.InItemCargoModel = '" & Replace(strItemMatchSQL, "'", "''") & "'"
                End If
            End If

            '>>>Check Curr Stock Qty
            lStockTotal = modWMSQty.SubWMSGetQtyStock(g_objService, 0, strCustomerNo, strWareHouseNo, _
                                                strCargoNo, strCargoStyleNo, strCargoCodeNo, _
                                                strMatch1No, strMatch2No, strMatch3No, _
                                                strMatch4No, strMatch5No, strMatch6No, strMatch7No, _
                                                lMatch1Type, lMatch2Type, strAttSQL)
            'Pickup YPWC Qty
            lYWCTotal = modWMSQty.SubWMSGetQtyYPWC(g_objService, 0, strCustomerNo, strWareHouseNo, _
                                                strCargoNo, strCargoStyleNo, strCargoCodeNo, _
                                                strMatch1No, strMatch2No, strMatch3No, _
                                                strMatch4No, strMatch5No, strMatch6No, strMatch7No, _
                                                lMatch1Type, lMatch2Type, lMyOutPreItemID, IIf(lType = 5, " And WMSInItem.InItemCargoModel = '" & Replace(strItemMatchSQL, "'", "''") & "'", ""))
            ' The whole planned quantity, not just the open part, must fit into stock minus the
            ' SubWMSGetQtyYPWC quantity. Example: planned 50, stock 60, YPWC 15 gives 45 and
            ' fails.
            If g_objService.SB_MyVal(orsStock.Fields("OutPreItemQty").Value) > lStockTotal - lYWCTotal Then
                strErrorMsg = "商品" & g_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.vOT_MATERIAL, strCargoNo) & "可配库存不足，不可配货!"
                Return False
            End If

            '>>>Allocate
            '>>>(PalletQty Partly Remain)
            '>>>(OPD Inc)
            '>>>Update OutPreItem Remain OutNum

            oOPD = New WMSOutPreItemDtl
            oOPD.SetService(g_objService)


            oPltDtl = New WMSPalletDtl
            oPltDtl.SetService(g_objService)


            strOPISQL = ""


            bKeyItem = False

            'Allocate for each PalletDtlID
            'Start
            orsStock = modWMSQty.SubWMSGetAllocateRS(g_objService, 0, strCustomerNo, strWareHouseNo, _
                                                           strCargoNo, strCargoStyleNo, strCargoCodeNo, _
                                                           strMatch1No, strMatch2No, strMatch3No, _
                                                           strMatch4No, strMatch5No, strMatch6No, strMatch7No, _
                                                           lMatch1Type, lMatch2Type, _
                                                           strAttSQL, strOrderBy)
            ' Walks pallets in recordset order, taking each one's free quantity until cPltQty
            ' reaches 0. Example: need 20, pallets with 12 and 15 free: the first gives 12 (8
            ' left), the second gives 8 and the method returns.
            Do While Not orsStock.EOF
                ' A pallet whose inbound item has a positive barcode count is a key item and needs
                ' barcode-level rows.
                If g_objService.SB_MyVal(orsStock.Fields("InItemBarCodeQty").Value) > 0 Then
                    bKeyItem = True
                Else
                    bKeyItem = False
                End If


                '>>>Maybe Add PrePalletDtL
                If Not bKeyItem Then
                    ' Free quantity on this pallet; negative counters are logged and stop the run.
                    lPltQty = g_objService.SB_MyVal(orsStock.Fields("PalletInCount").Value) - g_objService.SB_MyVal(orsStock.Fields("AllocateQty").Value)
                    If lPltQty < 0 Then
                        g_objService.Sys_WriteDebug("严重错误", "PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value))
                        strErrorMsg = "严重错误:PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value)
                        Return False
                    End If

                    Dim lMyOutPreItemDtlID2 As Integer = -1
                    ' Only when allocations already exist is the recordset searched for a detail
                    ' row on this pallet; otherwise -1 makes the helper produce an INSERT.
                    If lToDo > 0 Then
                        lMyOutPreItemDtlID2 = SubGetAllocateOutPreItemDtlID(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), orsAllocate)
                    End If

                    ' Whole pallet taken: its SQL is queued, and once the need is covered the
                    ' queued batch runs and the method returns.
                    If cPltQty >= lPltQty Then
                        strOPISQL = strOPISQL & SubMakeAllocateWithoutItemDtl(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, lPltQty, orsStock, lMyOutPreItemDtlID2) & ";"
                        cPltQty = cPltQty - lPltQty
                        If cPltQty <= 0 Then
                            If strOPISQL.Length > 0 Then
                                Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                                strOPISQL = ""
                            End If

                            Return True
                        End If
                    Else
                        ' Partial pallet: only the remaining need is queued, then the batch runs,
                        ' since nothing more is needed after this pallet.
                        If cPltQty <= 0 Then
                            If strOPISQL.Length > 0 Then
                                Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                                strOPISQL = ""
                            End If

                            Return True
                        End If
                        strOPISQL = strOPISQL & SubMakeAllocateWithoutItemDtl(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, cPltQty, orsStock, lMyOutPreItemDtlID2) & ";"

                        If strOPISQL.Length > 0 Then
                            Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                            strOPISQL = ""
                        End If
                        cPltQty = 0

                        Return True
                    End If
                Else
                    'Direct
                    lPltQty = g_objService.SB_MyVal(orsStock.Fields("PalletInCount").Value) - g_objService.SB_MyVal(orsStock.Fields("AllocateQty").Value)
                    If lPltQty < 0 Then
                        g_objService.Sys_WriteDebug("严重错误", "PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value))
                        strErrorMsg = "严重错误:PalletInCount" & "-" & "AllocateQty小于0， PalletDtlID=" & g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value)
                        Return False
                    End If

                    Dim lMyOutPreItemDtlID2 As Integer = -1
                    If lToDo > 0 Then
                        lMyOutPreItemDtlID2 = SubGetAllocateOutPreItemDtlID(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), orsAllocate)
                    End If

                    If cPltQty >= lPltQty Then
                        ' SubMakeAllocateWithItemDtl writes at once and returns the detail ID, 0
                        ' or -1; only a result above 1 counts as success here. Queued SQL from
                        ' earlier pallets is flushed once the need is covered.
                        If SubMakeAllocateWithItemDtl(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, lPltQty, orsStock, lMyOutPreItemDtlID2) > 1 Then
                            cPltQty = cPltQty - lPltQty
                            If cPltQty <= 0 Then
                                If strOPISQL.Length > 0 Then
                                    Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                                    strOPISQL = ""
                                End If

                                Return True
                            End If
                        Else
                            strErrorMsg = "WMSPalletDtl配货错误！" & strErrorMsg
                            Return False
                        End If
                    Else
                        If cPltQty <= 0 Then
                            If strOPISQL.Length > 0 Then
                                Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                                strOPISQL = ""
                            End If

                            Return True
                        End If
                        Dim oPartyPlt As Boolean = True
                        If g_objService.SB_MyVal(g_objService.DB_GetSystemValue(21074)) = 1 Then
                            oPartyPlt = False
                        End If

                        If SubMakeAllocateWithItemDtl(g_objService.SB_MyVal(orsStock.Fields("PalletDtlID").Value), lMyOutPreItemID, cPltQty, orsStock, lMyOutPreItemDtlID2) > 1 Then
                            cPltQty = 0
                            If strOPISQL.Length > 0 Then
                                Call g_objService.DB_ExecUpdateSQL(strOPISQL, False)
                                strOPISQL = ""
                            End If
                            Return True
                        Else
                            strErrorMsg = "WMSPalletDtl配货错误！" & strErrorMsg
                            Return False
                        End If
                    End If
                End If

                orsStock.MoveNext()
            Loop

            'Batch OK
            If strOPISQL.Length > 0 Then
                ' Rows ran out before the need reached 0: whatever is queued runs and its result
                ' is returned; with nothing queued the method returns True.
                Return g_objService.DB_ExecUpdateSQL(strOPISQL, False)
            End If
            Return True
        Else
            strErrorMsg = "OutPreItem装载错误！ID=" & lMyOutPreItemID
            Return False
        End If
    End Function

    ''' <summary>
    ''' Removes every allocation of a line: each WMSOutPreItemDtl row is deleted, and for barcoded
    ''' goods its WMSOutPreItemDtlBC rows too, after which CheckTotal recounts the line and its
    ''' header. A shipped header blocks the cancel. Exceptions are written to the debug log and turn
    ''' into False.
    ''' </summary>
    Public Function MakeItemAllocateCancel(ByVal lMyOutPreItemID As Integer) As Boolean
        If lMyOutPreItemID < 1 Then
            strErrorMsg = "OutPreItemID值无效！"
            Return False
        End If

        Try

            Dim oOPD As WMSOutPreItemDtl
            Dim orsOPD As ADODB.Recordset
            Dim strOPDSQL As String
            Dim oOPDBC As WMSOutPreItemDtlBC
            Dim orsBC As ADODB.Recordset
            Dim strBCSQL As String

            '>>>Check If Allocated
            strOPDSQL = "Select WMSOutPreMain.OutMainID from WMSOutPreItem,WMSOutPreMain Where WMSOutPreItem.OutPreMainID=WMSOutPreMain.OutPreMainID And WMSOutPreItem.OutPreItemID=" & lMyOutPreItemID
            ' A line without a header row passes this check.
            orsOPD = g_objService.DB_ExecSelectSQL(strOPDSQL, False)
            If Not orsOPD.EOF Then
                If g_objService.SB_MyVal(orsOPD.Fields("OutMainID").Value) > 0 Then
                    strErrorMsg = "对应出库计划已经实际出库，不可取消配货！"
                    Return False
                End If
            End If

            '>>>OutPreItemDtl
            oOPD = New WMSOutPreItemDtl
            oOPD.SetService(g_objService)
            ' Left joins keep detail rows that have no pallet or inbound item, such as type-1
            ' location rows; their barcode count then comes back without a value.
            strOPDSQL = "Select OutPreItemDtlID,InItemBarCodeQty from WMSOutPreItemDtl Left Join WMSPalletDtl On WMSOutPreItemDtl.PrePalletDtlID =WMSPalletDtl.PalletDtlID Left Join WMSInItem On WMSPalletDtl.InItemID=WMSInItem.InItemID Where (WMSOutPreItemDtl.OutPreItemID=" & lMyOutPreItemID
            strOPDSQL = strOPDSQL & ") "
            orsOPD = g_objService.DB_ExecSelectSQL(strOPDSQL, False)
            Do While Not orsOPD.EOF
                oOPD.ClearData(0)
                ' The detail row is deleted first; its ID is still read from the recordset for the
                ' barcode cleanup below.
                oOPD.Delete(g_objService.SB_MyVal(orsOPD.Fields("OutPreItemDtlID").Value))
                'Sepreated Item
                If g_objService.SB_MyVal(orsOPD.Fields("InItemBarCodeQty").Value) > 0 Then
                    ' Barcode rows exist only for barcoded goods, so the lookup runs only when the
                    ' inbound item has a positive barcode count.
                    oOPDBC = New WMSOutPreItemDtlBC
                    oOPDBC.SetService(g_objService)

                    strBCSQL = "Select OutPreItemDtlBCID From WMSOutPreItemDtlBC Where OutPreItemDtlID=" & orsOPD.Fields("OutPreItemDtlID").Value
                    orsBC = g_objService.DB_ExecSelectSQL(strBCSQL, False)
                    Do While Not orsBC.EOF
                        oOPDBC.Delete(orsBC.Fields("OutPreItemDtlBCID").Value)
                        orsBC.MoveNext()
                    Loop
                End If
                orsOPD.MoveNext()
            Loop

            'Total
            Call CheckTotal(lMyOutPreItemID)

            ' Reached after all deletes; the results of the individual Delete calls are not
            ' checked.
            Return True
        Catch ex As Exception
            g_objService.Sys_WriteDebug("MakeItemAllocateCancel", ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Recounts a line from its detail rows: ReadyItemQty from PreItemDtlQty, ReadyPkgQty from
    ''' PreItemDtlPkgQty, OutPreItemOutQty from PreChkQty, each 0 when no rows exist. For a positive
    ''' header ID, WMSOutPreMain.CheckTotal then recounts the header. A key that does not load does
    ''' nothing.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim lQty As Decimal
        Dim lPkg As Decimal

        lQty = 0
        lPkg = 0

        Dim oOPIOBL As New WMSOutPreItem
        oOPIOBL.SetService(g_objService)
        If oOPIOBL.LoadFromDB(lKeyID) Then
            Dim strSQL As String

            strSQL = "Update WMSOutPreItem Set "
            strSQL = strSQL & " ReadyItemQty=(Select ISNULL(SUM(PreItemDtlQty),0) from WMSOutPreItemDtl Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID),"
            strSQL = strSQL & " ReadyPkgQty=(Select ISNULL(SUM(PreItemDtlPkgQty),0) from WMSOutPreItemDtl Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID),"
            strSQL = strSQL & " OutPreItemOutQty=(Select ISNULL(SUM(PreChkQty),0) from WMSOutPreItemDtl Where WMSOutPreItemDtl.OutPreItemID=WMSOutPreItem.OutPreItemID)"
            strSQL = strSQL & " Where OutPreItemID=" & lKeyID.ToString

            g_objService.DB_ExecUpdateSQL(strSQL, False)

            If oOPIOBL.OutPreMainID > 0 Then
                Dim oOBL As New WMSOutPreMain
                oOBL.SetService(g_objService)
                oOBL.CheckTotal(oOPIOBL.OutPreMainID)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sums PreItemDtlQty over the remaining rows and leaves the recordset at EOF, which is why
    ''' SubGetAllocateOutPreItemDtlID rewinds before searching.
    ''' </summary>
    Private Function SubGetAllocateQty(ByVal rs As ADODB.Recordset) As Decimal
        Dim lReturn As Decimal
        lReturn = 0
        While Not rs.EOF
            lReturn = lReturn + g_objService.SB_MyVal(rs.Fields("PreItemDtlQty").Value)
            rs.MoveNext()
        End While
        Return lReturn
    End Function

    ''' <summary>
    ''' Pallet-side allocations of a line (PreItemType other than 1) in a static, read-only
    ''' recordset, so it can be read more than once.
    ''' </summary>
    Private Function SubGetAllocateRs(ByVal lOutPreItemID As Integer) As ADODB.Recordset
        Dim strSQL As String
        Dim rsReturn As New ADODB.Recordset

        strSQL = "Select OutPreItemDtlID,PrePalletDtlID,PreItemDtlQty From WMSOutPreItemDtl Where PreItemType<>1 and (OutPreItemID=" & lOutPreItemID & ")"
        g_objService.DB_GetRecordSet(rsReturn, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

        Return rsReturn
    End Function

    ''' <summary>
    ''' First detail row on the given pallet detail, or -1 when there is none; it rewinds first, so
    ''' it can be called once per pallet inside the allocation loop.
    ''' </summary>
    Private Function SubGetAllocateOutPreItemDtlID(ByVal lMyPalletDtlID As Integer, ByVal rs As ADODB.Recordset) As Integer
        rs.MoveFirst()
        While Not rs.EOF
            If lMyPalletDtlID = g_objService.SB_MyVal(rs.Fields("PrePalletDtlID").Value) Then
                Return g_objService.SB_MyVal(rs.Fields("OutPreItemDtlID").Value)
            End If
            rs.MoveNext()
        End While
        Return -1
    End Function

    ''' <summary>
    ''' Writes a WMS log entry of type Log_WMS_OutPreMain with the deleted line's key, cargo,
    ''' quantities, style and code, tagged with its order bill and header IDs.
    ''' </summary>
    Private Sub SubMakeLogDelete(ByVal oOutPreItem As WMSOutPreItem)
        Dim strLog As String
        strLog = "删除出库计划货物明细(Delete WMSOutPreItem) -- ID=" & Trim(oOutPreItem.OutPreItemID) & "|"
        strLog = strLog & " 货物名称=" & Trim(oOutPreItem.OutPreItemCargoNo) & "," & Trim(oOutPreItem.OutPreItemCargoName) & "|"
        strLog = strLog & " 出库PCS=" & oOutPreItem.OutPreItemQty & ",已配PCS=" & oOutPreItem.ReadyItemQty & ",货物型号=" & oOutPreItem.OutPreItemStyleNo & ",货物批号=" & oOutPreItem.OutPreItemCodeNo & "|"
        G_MakeLogWMS(g_objService, SysLogType.Log_WMS_OutPreMain, strLog, oOutPreItem.OrderBillID, -1, -1, oOutPreItem.OutPreMainID, -1, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    ''' <summary>
    ''' Recounts the header through WMSOutPreMain.CheckTotal and the order bill through
    ''' WMSFunMain.MakeOBLTotalQty, each only for an ID above 0.
    ''' </summary>
    Private Sub SubCheckTotal(ByVal lMyOutPreMainID As Integer, ByVal lMyOrderBillID As Integer)

        If lMyOutPreMainID > 0 Then
            Dim oOPB As New WMSOutPreMain
            oOPB.SetService(g_objService)
            oOPB.CheckTotal(lMyOutPreMainID)
        End If

        If lMyOrderBillID > 0 Then
            Dim oODB As New WMSFunMain
            oODB.SetService(g_objService)
            oODB.MakeOBLTotalQty(0, lMyOrderBillID)
        End If

    End Sub


    ''' <summary>
    ''' Fills a line from the material master. A missing cargo number is looked up from
    ''' OutPreItemCode as MaterialBarCode, then from OutPreItemCargoName as MaterialNameC, among
    ''' materials with ValidFlag 1. The material supplies name, style, code, package data,
    ''' dimensions, weights and price, and amount, total weight and total volume follow from the
    ''' current quantity. Returns False if no cargo number results or the material does not load.
    ''' </summary>
    Public Function MakeDefFromMaterial() As Boolean

        Dim orsStock As ADODB.Recordset


        '>>>Make Default from CargoNo
        If strOutPreItemCargoNo.Length = 0 Then
            If strOutPreItemCode.Length > 0 Then
                orsStock = g_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialBarCode='" & Replace(strOutPreItemCode, "'", "''") & "'", False)
                If Not orsStock.EOF Then
                    strOutPreItemCargoNo = g_objService.SB_MyTrim(orsStock.Fields("MaterialNo").Value)
                End If
            End If
        End If

        '>>>Make Default from CargoNo
        If strOutPreItemCargoNo.Length = 0 Then
            If strOutPreItemCargoName.Length > 0 Then
                orsStock = g_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where ValidFlag=1 And MaterialNameC='" & Replace(strOutPreItemCargoName, "'", "''") & "'", False)
                If Not orsStock.EOF Then
                    strOutPreItemCargoNo = g_objService.SB_MyTrim(orsStock.Fields("MaterialNo").Value)
                End If
            End If
        End If


        If strOutPreItemCargoNo.Length > 0 Then
            Dim oMTM As New MTMaterial
            oMTM.SetService(g_objService)
            If oMTM.LoadFromDB(strOutPreItemCargoNo) Then
                OutPreItemCargoName = oMTM.MaterialNameC
                OutPreItemStyleNo = oMTM.CargoStyleNo
                OutPreItemCodeNo = oMTM.CargoCodeNo
                OutPreQtyPerPackage = oMTM.Obj_Package.MinCount
                PackageName = oMTM.Obj_Package.PackageStyle
                OutPreItemLength = oMTM.Obj_Package.LenCount
                OutPreItemWidth = oMTM.Obj_Package.WidCount
                OutPreItemHeight = oMTM.Obj_Package.HeiCount
                OutPreItemVolumn = oMTM.Obj_Package.VOLCount
                OutPreItemWeight = oMTM.Obj_Package.WTCount
                OutPreItemNetWt = oMTM.Obj_Package.NetWTCount
                ' Price, amount, total weight and total volume are written to the fields, so these
                ' lines do not call ChangeObjStatus; the property calls above already did for a
                ' changed loaded line.
                cOutPreItemPri = oMTM.Obj_Package.UnitPrice


                ' The package count is derived only when none is set. Example: 25 pieces at 12 per
                ' package gives Ceiling(2.083) = 3.
                If cOutPrePackageQty <= 0 And cOutPreQtyPerPackage > 0 Then
                    OutPrePackageQty = CDec(Math.Ceiling(cOutPreItemQty / cOutPreQtyPerPackage))
                End If

                cOutPreItemAmount = cOutPreItemPri * cOutPreItemQty
                cOutPreItemTolWt = cOutPreItemWeight * cOutPreItemQty
                cOutPreItemTolVol = OutPreItemVolumn * cOutPreItemQty
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Adds an inbound item's free quantity to a plan, either by raising a matching line or by
    ''' creating one, and saves it. An order bill or a header must be given. A quantity of 0 or less
    ''' means all of InItemQty minus InItemAllocateQty; a larger request than that is rejected.
    ''' </summary>
    Public Function MakeFromInItem(ByVal lMyInItemID As Integer, ByVal lQty As Decimal, ByVal lMyOrderBillID As Integer, ByVal lMyOutPreMainID As Integer) As Boolean
        Dim oIN As New WMSInItem
        oIN.SetService(g_objService)
        Dim oOP As WMSOutPreItem
        oOP = New WMSOutPreItem
        oOP.SetService(g_objService)
        Dim lMyOutPreItemID As Integer
        Dim orsStock As ADODB.Recordset
        Dim strWhere As String

        If lMyOrderBillID < 1 And lMyOutPreMainID < 1 Then
            strErrorMsg = "OrderBillID和OutPreMainID不能都为空!"
            Return False
        End If

        If oIN.LoadFromDB(lMyInItemID) Then
            If lQty <= 0 Then
                If oIN.InItemQty - oIN.InItemAllocateQty <= 0 Then
                    strErrorMsg = "可配数量错误!"
                    Return False
                End If

                lQty = oIN.InItemQty - oIN.InItemAllocateQty
                oOP.OutPreItemQty = oIN.InItemQty - oIN.InItemAllocateQty
            Else
                If lQty > oIN.InItemQty - oIN.InItemAllocateQty Then
                    strErrorMsg = "出库数量不能大于可配数量!"
                    Return False
                End If
                oOP.OutPreItemQty = lQty
            End If

            strWhere = ""
            ' A matching line has the same cargo number, first match number and type, color, match
            ' numbers 3 to 5 and cargo model within the given header.
            If lMyOutPreMainID > 0 Then
                oOP.OutPreMainID = lMyOutPreMainID
                strWhere = "select OutPreItemID from WMSOutPreItem where OutPreItemCargoNo='" & Replace(oIN.InItemCargoNo, "'", "''") & "'" _
                    & " and OutPreItemMatch1No='" & Replace(oIN.InItemMatch1No, "'", "''") & "' and OutPreItemMatch1Type= " & CStr(oIN.InItemMatch1Type) & ""
                strWhere = strWhere & " and OutPreItemColor='" & Replace(oIN.InItemColor, "'", "''") & "' and OutPreItemMatch3No='" & Replace(oIN.InItemMatch3No, "'", "''") _
                                    & "' and OutPreItemMatch4No='" & Replace(oIN.InItemMatch4No, "'", "''") _
                                    & "' and OutPreItemMatch5No='" & Replace(oIN.InItemMatch5No, "'", "''") _
                                    & "' and OutPreItemCargoModel='" & Replace(oIN.InItemCargoModel, "'", "''") _
                                    & "' and OutPreMainID=" & lMyOutPreMainID & ""
            End If
            ' When an order bill is given this query replaces the header query, so the order bill
            ' wins if both IDs are set.
            If lMyOrderBillID > 0 Then
                oOP.OrderBillID = lMyOrderBillID
                strWhere = "select OutPreItemID from WMSOutPreItem where OutPreItemCargoNo='" & Replace(oIN.InItemCargoNo, "'", "''") & "'" _
                    & " and OutPreItemMatch1No='" & Replace(oIN.InItemMatch1No, "'", "''") & "' and OutPreItemMatch1Type= " & CStr(oIN.InItemMatch1Type) & ""
                strWhere = strWhere & " and OutPreItemColor='" & Replace(oIN.InItemColor, "'", "''") & "'and OutPreItemMatch3No='" & Replace(oIN.InItemMatch3No, "'", "''") _
                                    & "' and OutPreItemMatch4No='" & Replace(oIN.InItemMatch4No, "'", "''") _
                                    & "' and OutPreItemMatch5No='" & Replace(oIN.InItemMatch5No, "'", "''") _
                                    & "' and OutPreItemCargoModel='" & Replace(oIN.InItemCargoModel, "'", "''") _
                                    & "' and OrderBillID=" & lMyOrderBillID & ""
            End If

            orsStock = g_objService.DB_ExecSelectSQL(strWhere, False)

            ' LoadFromDB overwrites the quantity set above with the stored one, and the new
            ' quantity is added to it. Example: stored 40 plus 10 gives 50.
            If Not orsStock.EOF Then
                lMyOutPreItemID = g_objService.SB_MyVal(orsStock.Fields("OutPreItemID").Value)
                oOP.LoadFromDB(lMyOutPreItemID)
                oOP.OutPreItemQty = oOP.OutPreItemQty + lQty
            End If

            ' Package count, amount, total volume and total weight are derived from the combined
            ' quantity; descriptive fields are overwritten from the inbound item.
            oOP.OutPrePackageQty = modWMSConvert.SubCvtPcsToPkg(g_objService, oOP.OutPreItemQty, oIN.InQtyPerPackage, lMyInItemID)
            oOP.OutPreItemColor = oIN.InItemColor
            oOP.OutPreItemCode = oIN.InItemCode
            oOP.OutPreItemHSCode = oIN.InItemHSCode
            oOP.OutPreItemCargoNo = oIN.InItemCargoNo
            oOP.OutPreItemStyleNo = oIN.InItemStyleNo
            oOP.OutPreItemCodeNo = oIN.InItemCodeNo
            oOP.OutPreItemMatch1No = oIN.InItemMatch1No
            oOP.OutPreItemMatch2No = oIN.InItemMatch2No
            oOP.OutPreItemMatch3No = oIN.InItemMatch3No
            oOP.OutPreItemMatch4No = oIN.InItemMatch4No
            oOP.OutPreItemMatch5No = oIN.InItemMatch5No
            oOP.OutPreItemMatch6No = oIN.InItemMatch6No
            oOP.OutPreItemMatch7No = oIN.InItemMatch7No
            oOP.OutPreItemMatch1Type = oIN.InItemMatch1Type
            oOP.PackageName = oIN.PackageName
            oOP.OutPreItemDesc = oIN.PackageNo
            oOP.OutPreItemCargoModel = oIN.InItemCargoModel
            oOP.OutPreItemCargoName = oIN.InItemCargoName
            oOP.OutPreItemLength = oIN.InItemLength
            oOP.OutPreItemHeight = oIN.InItemHeight
            oOP.OutPreItemWidth = oIN.InItemWidth
            oOP.OutPreItemVolumn = oIN.InItemVolumn
            oOP.OutPreItemWeight = oIN.InItemWeight
            oOP.OutPreQtyPerPackage = oIN.InQtyPerPackage
            oOP.OutPreItemPri = oIN.InItemPri
            oOP.OutPreItemAmount = oIN.InItemPri * oOP.OutPreItemQty
            oOP.OutPreItemTolVol = oIN.InItemVolumn * oOP.OutPreItemQty
            oOP.OutPreItemTolWt = oIN.InItemWeight * oOP.OutPreItemQty
            ' SaveToDB inserts a new line or updates the matched one, depending on whether the
            ' matching load succeeded.
            Return oOP.SaveToDB()

        Else
            strErrorMsg = oIN.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Creates a new line in the given header from an inbound item, then runs automatic allocation
    ''' limited to pallets of that inbound item. Quantity rules follow MakeFromInItem; no existing
    ''' line is merged.
    ''' </summary>
    Public Function MakeFromInItemAlloc(ByVal lMyOutPreMainID As Integer, ByVal lMyInItemID As Integer, ByVal lQty As Decimal) As Boolean
        Dim oIN As New WMSInItem
        oIN.SetService(g_objService)
        Dim oOP As New WMSOutPreItem
        oOP.SetService(g_objService)

        If lMyOutPreMainID < 1 Then
            strErrorMsg = "OutPreMainID不能为空!"
            Return False
        End If

        If oIN.LoadFromDB(lMyInItemID) Then
            If lMyOutPreMainID > 0 Then
                oOP.OutPreMainID = lMyOutPreMainID
            End If
            If lQty <= 0 Then
                If oIN.InItemQty - oIN.InItemAllocateQty <= 0 Then
                    strErrorMsg = "可配数量错误!"
                    Return False
                End If

                lQty = oIN.InItemQty - oIN.InItemAllocateQty
                oOP.OutPreItemQty = oIN.InItemQty - oIN.InItemAllocateQty
            Else
                If lQty > oIN.InItemQty - oIN.InItemAllocateQty Then
                    strErrorMsg = "出库数量不能大于可配数量!"
                    Return False
                End If
                oOP.OutPreItemQty = lQty
            End If

            ' The package count uses lQty, which equals the line quantity in both branches above.
            oOP.OutPrePackageQty = modWMSConvert.SubCvtPcsToPkg(g_objService, lQty, oIN.InQtyPerPackage, lMyInItemID)
            oOP.OutPreItemColor = oIN.InItemColor
            oOP.OutPreItemCode = oIN.InItemCode
            oOP.OutPreItemHSCode = oIN.InItemHSCode
            oOP.OutPreItemCargoNo = oIN.InItemCargoNo
            oOP.OutPreItemStyleNo = oIN.InItemStyleNo
            oOP.OutPreItemCodeNo = oIN.InItemCodeNo
            oOP.OutPreItemMatch1No = oIN.InItemMatch1No
            oOP.OutPreItemMatch2No = oIN.InItemMatch2No
            oOP.OutPreItemMatch3No = oIN.InItemMatch3No
            oOP.OutPreItemMatch4No = oIN.InItemMatch4No
            oOP.OutPreItemMatch5No = oIN.InItemMatch5No
            oOP.OutPreItemMatch6No = oIN.InItemMatch6No
            oOP.OutPreItemMatch7No = oIN.InItemMatch7No
            oOP.PackageName = oIN.PackageName
            oOP.OutPreItemCargoName = oIN.InItemCargoName
            oOP.OutPreItemLength = oIN.InItemLength
            oOP.OutPreItemHeight = oIN.InItemHeight
            oOP.OutPreItemWidth = oIN.InItemWidth
            oOP.OutPreItemVolumn = oIN.InItemVolumn
            oOP.OutPreItemWeight = oIN.InItemWeight
            oOP.OutPreQtyPerPackage = oIN.InQtyPerPackage
            oOP.OutPreItemPri = oIN.InItemPri
            oOP.OutPreItemAmount = oIN.InItemPri * oOP.OutPreItemQty
            oOP.OutPreItemTolVol = oIN.InItemVolumn * oOP.OutPreItemQty
            oOP.OutPreItemTolWt = oIN.InItemWeight * oOP.OutPreItemQty
            If oOP.SaveToDB() Then
                ' Allocation runs after the insert because it needs the new OutPreItemID; an
                ' allocation failure returns False while the saved line remains.
                If Not oOP.MakeItemAllocateAuto(0, oOP.OutPreItemID, " And (WMSPalletDtl.InItemID=" & lMyInItemID & ")", "") Then
                    strErrorMsg = oOP.ErrorMessage
                    Return False
                End If

                Return True
            Else
                strErrorMsg = oOP.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = oIN.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Like MakeFromInItemAlloc but starting from one pallet detail: the available quantity is
    ''' PalletInCount minus OutPcsQty, the inbound item supplies descriptive values, and automatic
    ''' allocation is limited to that pallet detail.
    ''' </summary>
    Public Function MakeFromPalletDtlAlloc(ByVal lMyOutPreMainID As Integer, ByVal lMyPalletDtlID As Integer, ByVal lQty As Decimal) As Boolean
        Dim oPL As New WMSPalletDtl
        oPL.SetService(g_objService)
        Dim oIN As New WMSInItem
        oIN.SetService(g_objService)
        Dim oOP As New WMSOutPreItem
        oOP.SetService(g_objService)

        If lMyOutPreMainID < 1 Then
            strErrorMsg = "OutPreMainID不能为空!"
            Return False
        End If

        If oPL.LoadFromDB(lMyPalletDtlID) Then
            oIN.LoadFromDB(oPL.InItemID)

            If lMyOutPreMainID > 0 Then
                oOP.OutPreMainID = lMyOutPreMainID
            End If
            If lQty <= 0 Then
                ' Example: a pallet with 40 in and 15 out offers 25; a request of 0 takes 25, a
                ' request of 30 is rejected.
                If oPL.PalletInCount - oPL.OutPcsQty <= 0 Then
                    strErrorMsg = "可配数量错误!"
                    Return False
                End If

                lQty = oPL.PalletInCount - oPL.OutPcsQty
                oOP.OutPreItemQty = oPL.PalletInCount - oPL.OutPcsQty
            Else
                If lQty > oPL.PalletInCount - oPL.OutPcsQty Then
                    strErrorMsg = "出库数量不能大于可配数量!"
                    Return False
                End If
                oOP.OutPreItemQty = lQty
            End If

            oOP.OutPrePackageQty = modWMSConvert.SubCvtPcsToPkg(g_objService, lQty, oIN.InQtyPerPackage, oPL.InItemID)
            oOP.OutPreItemColor = oIN.InItemColor
            oOP.OutPreItemCode = oIN.InItemCode
            oOP.OutPreItemHSCode = oIN.InItemHSCode
            oOP.OutPreItemCargoNo = oIN.InItemCargoNo
            oOP.OutPreItemStyleNo = oIN.InItemStyleNo
            oOP.OutPreItemCodeNo = oIN.InItemCodeNo
            oOP.OutPreItemMatch1No = oIN.InItemMatch1No
            oOP.OutPreItemMatch2No = oIN.InItemMatch2No
            oOP.OutPreItemMatch3No = oIN.InItemMatch3No
            oOP.OutPreItemMatch4No = oIN.InItemMatch4No
            oOP.OutPreItemMatch5No = oIN.InItemMatch5No
            oOP.OutPreItemMatch6No = oIN.InItemMatch6No
            oOP.OutPreItemMatch7No = oIN.InItemMatch7No
            oOP.PackageName = oIN.PackageName
            oOP.OutPreItemCargoName = oIN.InItemCargoName
            oOP.OutPreItemLength = oIN.InItemLength
            oOP.OutPreItemHeight = oIN.InItemHeight
            oOP.OutPreItemWidth = oIN.InItemWidth
            oOP.OutPreItemVolumn = oIN.InItemVolumn
            oOP.OutPreItemWeight = oIN.InItemWeight
            oOP.OutPreQtyPerPackage = oIN.InQtyPerPackage
            oOP.OutPreItemPri = oIN.InItemPri
            oOP.OutPreItemAmount = oIN.InItemPri * oOP.OutPreItemQty
            oOP.OutPreItemTolVol = oIN.InItemVolumn * oOP.OutPreItemQty
            oOP.OutPreItemTolWt = oIN.InItemWeight * oOP.OutPreItemQty
            If oOP.SaveToDB() Then
                If Not oOP.MakeItemAllocateAuto(0, oOP.OutPreItemID, " And (WMSPalletDtl.PalletDtlID=" & lMyPalletDtlID & ")", "") Then
                    strErrorMsg = oOP.ErrorMessage
                    Return False
                End If

                Return True
            Else
                strErrorMsg = oOP.ErrorMessage
                Return False
            End If
        Else
            strErrorMsg = oIN.ErrorMessage
            Return False
        End If
    End Function

    ''' <summary>
    ''' Normalizes fields right before SaveToDB builds SQL: IDs below 1 become -1, a non-positive
    ''' pieces per package becomes 1, and derived values are recomputed where their inputs are
    ''' positive. Derived values whose inputs are zero keep what they had.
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
        If cOutPreItemLength > 0 And cOutPreItemWidth > 0 And cOutPreItemHeight > 0 Then
            ' Volume comes first so the total volume below uses it. Example: 50 x 40 x 30 = 60000,
            ' divided by 1000000 gives 0.06. It goes through the property, which changes nothing
            ' here because SaveToDB calls this only for NEW or MODIFY.
            OutPreItemVolumn = (cOutPreItemLength * cOutPreItemWidth * cOutPreItemHeight) / 1000000
        End If
        ' Example: price 2.5 times 8 pieces gives an amount of 20.
        If cOutPreItemPri > 0 And cOutPreItemQty > 0 Then
            cOutPreItemAmount = cOutPreItemPri * cOutPreItemQty
        End If

        If cOutPreItemWeight > 0 And cOutPreItemQty > 0 Then
            cOutPreItemTolWt = cOutPreItemWeight * cOutPreItemQty
        End If

        If cOutPreItemVolumn > 0 And cOutPreItemQty > 0 Then
            cOutPreItemTolVol = cOutPreItemVolumn * cOutPreItemQty
        End If


    End Sub

    ''' <summary>
    ''' Writes a pallet allocation at once and splits it onto barcodes through
    ''' modAllocItemDtl.SubAllocItemDtl. Returns the detail ID on success, 0 when the barcode split
    ''' fails, -1 when the quantity exceeds the pallet's free quantity or the new row cannot be
    ''' saved. With lMyOutPreItemDtlID below 1 a new row is inserted, otherwise the existing row is
    ''' increased.
    ''' </summary>
    Friend Function SubMakeAllocateWithItemDtl(ByVal lMyPalletDtlID As Integer, ByVal lMyOutPreItemID As Integer, ByVal lQty As Decimal, ByVal rs As ADODB.Recordset, ByVal lMyOutPreItemDtlID As Integer) As Integer
        Dim oOPIDT As WMSOutPreItemDtl
        oOPIDT = New WMSOutPreItemDtl
        oOPIDT.SetService(g_objService)

        If lQty > g_objService.SB_MyVal(rs.Fields("PalletInCount").Value) - g_objService.SB_MyVal(rs.Fields("AllocateQty").Value) Then
            strErrorMsg = "PalletDtl配货数量" & lQty & "不能大于可配货数量" & g_objService.SB_MyVal(rs.Fields("PalletInCount").Value) - g_objService.SB_MyVal(rs.Fields("AllocateQty").Value)
            Return -1
        End If

        Dim strSQL As String

        If lMyOutPreItemDtlID < 1 Then
            oOPIDT.InItemID = g_objService.SB_MyVal(rs.Fields("InItemID").Value)
            oOPIDT.OutPreItemID = lMyOutPreItemID
            oOPIDT.PreItemDtlQty = lQty
            ' Packages are prorated from the pallet. Example: 10 packages for 100 pieces,
            ' allocating 25 pieces gives 2.5 packages.
            oOPIDT.PreItemDtlPkgQty = g_objService.SB_MyVal(rs.Fields("PackageQty").Value) * lQty / g_objService.SB_MyVal(rs.Fields("PalletInCount").Value)
            oOPIDT.PrePalletDtlID = lMyPalletDtlID
            oOPIDT.PreItemType = 0
            oOPIDT.PreLocationNo = g_objService.SB_MyTrim(rs.Fields("LocationNo").Value)
            oOPIDT.PreLocationQty = 0
            oOPIDT.PreFromID = -1
            If oOPIDT.SaveToDB() Then
                If Not modAllocItemDtl.SubAllocItemDtl(g_objService, oOPIDT.OutPreItemDtlID, oOPIDT.PrePalletDtlID, lQty, strErrorMsg) Then
                    Return 0
                Else
                    Return oOPIDT.OutPreItemDtlID
                End If
            Else
                strErrorMsg = "OutPreItemDtl新增保存错误！" & oOPIDT.ErrorMessage
                Return -1
            End If
        Else
            ' Adds the pieces and the prorated packages to the existing row in place, so repeated
            ' allocation from one pallet keeps a single row.
            strSQL = "Update WMSOutPreItemDtl Set PreItemDtlQty=PreItemDtlQty+" & lQty & ",PreItemDtlPkgQty=PreItemDtlPkgQty+" & g_objService.SB_MyVal(rs.Fields("PackageQty").Value) * lQty / g_objService.SB_MyVal(rs.Fields("PalletInCount").Value) & " Where OutPreItemDtlID=" & lMyOutPreItemDtlID & ";"
            g_objService.DB_ExecUpdateSQL(strSQL, False)

            If Not modAllocItemDtl.SubAllocItemDtl(g_objService, lMyOutPreItemDtlID, lMyPalletDtlID, lQty, strErrorMsg) Then
                Return 0
            Else
                Return lMyOutPreItemDtlID
            End If
        End If
    End Function

    ''' <summary>
    ''' Counterpart of SubMakeAllocateWithItemDtl without barcodes that writes nothing: it returns
    ''' SQL text, an INSERT from WMSOutPreItemDtl.GetInsertSQL or an UPDATE increasing an existing
    ''' row, for the caller to batch.
    ''' </summary>
    Friend Function SubMakeAllocateWithoutItemDtl(ByVal lMyPalletDtlID As Integer, ByVal lMyOutPreItemID As Integer, ByVal lQty As Decimal, ByVal rs As ADODB.Recordset, ByVal lMyOutPreItemDtlID As Integer) As String
        Dim oOPIDT As WMSOutPreItemDtl
        oOPIDT = New WMSOutPreItemDtl
        oOPIDT.SetService(g_objService)

        If lMyOutPreItemDtlID < 0 Then
            oOPIDT.ClearData(0)

            oOPIDT.InItemID = g_objService.SB_MyVal(rs.Fields("InItemID").Value)
            oOPIDT.OutPreItemID = lMyOutPreItemID
            oOPIDT.PreItemDtlQty = lQty
            oOPIDT.PreItemDtlPkgQty = g_objService.SB_MyVal(rs.Fields("PackageQty").Value) * lQty / g_objService.SB_MyVal(rs.Fields("PalletInCount").Value)
            oOPIDT.PrePalletDtlID = g_objService.SB_MyVal(rs.Fields("PalletDtlID").Value)
            oOPIDT.PreItemType = 0
            oOPIDT.PreLocationNo = g_objService.SB_MyTrim(rs.Fields("LocationNo").Value)
            oOPIDT.PreLocationQty = 0

            ' The detail object is never saved; only its INSERT text is used, so no new ID exists
            ' until the caller's batch runs.
            Return oOPIDT.GetInsertSQL
        Else
            Return "Update WMSOutPreItemDtl Set PreItemDtlQty=PreItemDtlQty+" & lQty & ",PreItemDtlPkgQty=PreItemDtlPkgQty+" & g_objService.SB_MyVal(rs.Fields("PackageQty").Value) * lQty / g_objService.SB_MyVal(rs.Fields("PalletInCount").Value) & " Where OutPreItemDtlID=" & lMyOutPreItemDtlID & ";"
        End If
    End Function

End Class
