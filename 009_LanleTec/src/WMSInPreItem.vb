' Maps one row of the WMSInPreItem table onto private fields and moves it between memory and the
' database through G_objService. LoadFromDB and Delete read a row by its InPreItemID through
' LoadDataFromDB. SaveToDB sends text from GetInsertSQL or GetUpdateSQL, both built by
' concatenating the current fields, and ClearData restores defaults. Setters, loads, copies, saves
' and deletes all share two values, the status and the ID, which together decide what the next
' save does. G_objService must report a connection before any load, save or delete can succeed,
' and SetService is the member here that assigns it.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' One row of the WMSInPreItem table. The status is NEW after construction, ClearData or Delete,
''' SAVED after a successful load or save, and CHANGED once a setter alters a value of a SAVED
''' record. SaveToDB chooses insert or update from that status.
''' </summary>
Public Class WMSInPreItem
    Inherits SysBaseCargo

    ' ----------------------------------------------------
    ' --  私有变量
    ' ----------------------------------------------------
    ' -- Const对象状态
    Private lObjStatus As SysObjStatusConstants
    ' -- Const错误信息
    Private strErrorMsg As String

    ' -- Table的成员声明
    ' -- Identity: True
    Private lInPreItemID As Integer
    ''' <summary>
    ''' ClearData sets this field to -1, as it does each reference field down to lExpressID. The SQL
    ''' builders write that -1 as a plain number, so an unset reference reaches the table as -1
    ''' rather than as NULL.
    ''' </summary>
    Private lInPreMainID As Integer
    Private lInItemID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lBomID As Integer
    ''' <summary>
    ''' The three Out fields are declared in the order 2, 1, 3. LoadDataFromDB, GetInsertSQL and
    ''' GetUpdateSQL list them in that same order, so keep the order when adding a neighbouring
    ''' column.
    ''' </summary>
    Private lInPreItemOut2ID As Integer
    Private lInPreItemOut1ID As Integer
    Private lInPreItemOut3ID As Integer
    Private lExpressID As Integer
    ''' <summary>
    ''' Type, status and quantity fields default to 0 in ClearData, unlike the reference IDs above,
    ''' which default to -1.
    ''' </summary>
    Private lInPreItemType As Integer
    ''' <summary>
    ''' Decimal fields are concatenated into the SQL text without quotes, so the text each value
    ''' turns into must be a valid SQL number.
    ''' </summary>
    Private cInPreItemQty As Decimal
    Private cInPreItemPri As Decimal
    Private cInPreItemAmount As Decimal
    Private strInPreItemCargoNo As String
    Private strInPreItemCargoName As String
    Private strInPreItemCargoModel As String
    Private strInPreItemDesc As String
    Private strInPreItemNote As String
    ''' <summary>
    ''' This is an ordinary table column that is loaded and saved like the rest. It has no link to
    ''' lObjStatus, which only tracks whether the in-memory values match the row, and no method in
    ''' this class reads it.
    ''' </summary>
    Private lInPreItemStatus As Integer
    Private cInPreItemLength As Decimal
    Private cInPreItemWidth As Decimal
    Private cInPreItemHeight As Decimal
    Private cInPreItemVolumn As Decimal
    Private cInPreItemNetWt As Decimal
    Private cInPreItemWeight As Decimal
    Private cInPreItemTolWt As Decimal
    Private cInPreItemTolVol As Decimal
    ''' <summary>
    ''' Although it sits among fields that default to 0, ClearData treats this as a reference and
    ''' sets it to -1.
    ''' </summary>
    Private lInPrePackageID As Integer
    Private cInPrePackageQty As Decimal
    Private cInPreQtyPerPackage As Decimal
    Private strInPreItemColor As String
    Private strInPreItemCode As String
    Private strInPreItemHSCode As String
    Private strLocationNote As String
    Private strInPreItemStyleNo As String
    Private strInPreItemCodeNo As String
    Private lPreItemLock As Integer
    ''' <summary>
    ''' The Date fields cannot hold Nothing, so an unset date is a real date value in memory and is
    ''' written to the table as one.
    ''' </summary>
    Private dtProductionDate As Date
    Private strPackageName As String
    Private cInPrePCSPerPallet As Decimal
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
    Private lInPreInstancyType As Integer
    Private dtInPreItemPicDate As Date
    Private dtInPreItemDeliverDate As Date
    Private lGoType As Integer
    Private lReadyItemQty As Integer
    Private lInPreItemPlanQty As Integer
    Private lReadyItemPkgQty As Integer
    Private dtExpiryDate As Date
    Private strInPreItemMatch1No As String
    Private strInPreItemMatch2No As String
    Private strInPreItemMatch3No As String
    Private strInPreItemMatch4No As String
    Private strInPreItemMatch5No As String
    Private strInPreItemMatch6No As String
    Private strInPreItemMatch7No As String
    ''' <summary>
    ''' Like lInPrePackageID, this defaults to -1 in ClearData, while the match type fields after it
    ''' default to 0.
    ''' </summary>
    Private lMTProcessID As Integer
    Private lInPreItemMatch1Type As Integer
    Private lInPreItemMatch2Type As Integer
    Private cInPreItemLossQty As Decimal
    Private cInPreItemLossWt As Decimal
    Private cInPreItemBrokenQty As Decimal
    Private cInPreItemActualLossQty As Decimal
    Private cInPreItemActualLossWt As Decimal
    Private cInPreCompensationWt As Decimal
    Private cInPreCompensationAmount As Decimal
    Private strItemCode As String
    Private cOrderCount As Decimal
    Private lUnitType As Integer
    Private lCurrencyType As Integer
    Private strOrgCountryNo As String
    Private strDestCountryNo As String
    Private strDestination As String
    Private strDutyMode As String
    Private strHSCode As String
    Private strCargoNameC As String
    Private strCargoNameE As String
    ''' <summary>
    ''' The 89 fields run in the same order as the columns in LoadDataFromDB, GetInsertSQL and
    ''' GetUpdateSQL. A column missing from one of those lists shows up by lining the four up
    ''' against each other.
    ''' </summary>
    Private strOrderMark As String

    ''' <summary>
    ''' Construction touches no database; every load, save and delete goes through G_objService,
    ''' which SetService assigns.
    ''' </summary>
    Public Sub New()
        ' -- 置缺省值
        Call SetDefaultNew()
    End Sub

    ' ********************************************************************************
    ' Summary:  设置Service
    ' Parameters:
    ' Returns: True / False
    ' ********************************************************************************
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' The service is stored only while it reports a connection. Otherwise False is returned
        ' and whatever G_objService held before stays in use.
        If objSvc.DB_IsConnect = True Then
            ' Only the object reference is stored, so this class and the caller share the same
            ' service object. A connection the caller closes later is seen here at the next
            ' DB_IsConnect check, which LoadFromDB, SaveToDB and Delete each repeat.
            G_objService = objSvc   ' Global Variable
            Return True
        Else
            ' SetService has no error handler, so an exception raised by DB_IsConnect reaches the
            ' caller instead of becoming a False result. ByRef has no visible effect, because the
            ' parameter is never reassigned.
            Return False
        End If
    End Function

    ' ----------------------------------------------------
    ' --  Public Properties定义
    ' ----------------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' The value read here predicts the next SaveToDB: NEW inserts, CHANGED updates every
            ' column, and SAVED returns True without writing.
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the status directly bypasses ChangeObjStatus. Setting NEW makes the next
            ' SaveToDB insert a new row, and setting SAVED makes it skip any pending changes.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Meaningful only after a method returned False. Failure text is appended across calls and is
    ''' not cleared on success.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ' -- Table的Properties
    ' -- Identity: True
    Public Property InPreItemID() As Integer
        Get
            ' Reads -1 after construction, ClearData, CopyFromDB or a successful Delete. After a
            ' successful insert it holds the value DB_GetInsertID returned. After a failed insert
            ' it can hold a value of 0 or below.
            Return lInPreItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other setter, this one does not call ChangeObjStatus. Changing the ID
            ' only redirects which row LoadFromDB and Delete use by default and which row
            ' GetUpdateSQL targets.
            lInPreItemID = Value
        End Set
    End Property
    ''' <summary>
    ''' This is the pattern of all the setters below: the status is touched only when the value
    ''' really differs. Assigning the same value keeps a SAVED record SAVED, and SaveToDB then
    ''' writes nothing.
    ''' </summary>
    Public Property InPreMainID() As Integer
        Get
            Return lInPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lInPreMainID <> Value Then
                lInPreMainID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InItemID() As Integer
        Get
            Return lInItemID
        End Get
        Set(ByVal Value As Integer)
            If lInItemID <> Value Then
                lInItemID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BomID() As Integer
        Get
            Return lBomID
        End Get
        Set(ByVal Value As Integer)
            If lBomID <> Value Then
                lBomID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut2ID() As Integer
        Get
            Return lInPreItemOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut2ID <> Value Then
                lInPreItemOut2ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut1ID() As Integer
        Get
            Return lInPreItemOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut1ID <> Value Then
                lInPreItemOut1ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemOut3ID() As Integer
        Get
            Return lInPreItemOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemOut3ID <> Value Then
                lInPreItemOut3ID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal Value As Integer)
            If lExpressID <> Value Then
                lExpressID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemType() As Integer
        Get
            Return lInPreItemType
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemType <> Value Then
                lInPreItemType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemQty() As Decimal
        Get
            Return cInPreItemQty
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison goes by value, so replacing 3.0 with 3.00 is not a change. Moving
            ' from 3 to 3.5 turns a SAVED record CHANGED.
            If cInPreItemQty <> Value Then
                cInPreItemQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPri() As Decimal
        Get
            Return cInPreItemPri
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemPri <> Value Then
                cInPreItemPri = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' This class never derives the amount from InPreItemQty and InPreItemPri. The value set here
    ''' is stored as given, and keeping the three consistent is up to the caller.
    ''' </summary>
    Public Property InPreItemAmount() As Decimal
        Get
            Return cInPreItemAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemAmount <> Value Then
                cInPreItemAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCargoNo() As String
        Get
            Return strInPreItemCargoNo
        End Get
        Set(ByVal Value As String)
            ' VB's string comparison treats Nothing and "" as equal, so replacing one with the
            ' other is not a change and does not mark the record. The same holds for every String
            ' property.
            If strInPreItemCargoNo <> Value Then
                strInPreItemCargoNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCargoName() As String
        Get
            Return strInPreItemCargoName
        End Get
        Set(ByVal Value As String)
            ' The <> test follows the project's Option Compare setting. Whether a change in letter
            ' case alone marks the record therefore depends on that setting.
            If strInPreItemCargoName <> Value Then
                strInPreItemCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCargoModel() As String
        Get
            Return strInPreItemCargoModel
        End Get
        Set(ByVal Value As String)
            If strInPreItemCargoModel <> Value Then
                strInPreItemCargoModel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDesc() As String
        Get
            Return strInPreItemDesc
        End Get
        Set(ByVal Value As String)
            If strInPreItemDesc <> Value Then
                strInPreItemDesc = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemNote() As String
        Get
            Return strInPreItemNote
        End Get
        Set(ByVal Value As String)
            If strInPreItemNote <> Value Then
                strInPreItemNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemStatus() As Integer
        Get
            Return lInPreItemStatus
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemStatus <> Value Then
                lInPreItemStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemLength() As Decimal
        Get
            Return cInPreItemLength
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemLength <> Value Then
                cInPreItemLength = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemWidth() As Decimal
        Get
            Return cInPreItemWidth
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemWidth <> Value Then
                cInPreItemWidth = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemHeight() As Decimal
        Get
            Return cInPreItemHeight
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemHeight <> Value Then
                cInPreItemHeight = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Volume is likewise not computed from length, width and height here, and InPreItemTolWt and
    ''' InPreItemTolVol are not computed from quantities either.
    ''' </summary>
    Public Property InPreItemVolumn() As Decimal
        Get
            Return cInPreItemVolumn
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemVolumn <> Value Then
                cInPreItemVolumn = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemNetWt() As Decimal
        Get
            Return cInPreItemNetWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemNetWt <> Value Then
                cInPreItemNetWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemWeight() As Decimal
        Get
            Return cInPreItemWeight
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemWeight <> Value Then
                cInPreItemWeight = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemTolWt() As Decimal
        Get
            Return cInPreItemTolWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemTolWt <> Value Then
                cInPreItemTolWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemTolVol() As Decimal
        Get
            Return cInPreItemTolVol
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemTolVol <> Value Then
                cInPreItemTolVol = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPrePackageID() As Integer
        Get
            Return lInPrePackageID
        End Get
        Set(ByVal Value As Integer)
            If lInPrePackageID <> Value Then
                lInPrePackageID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPrePackageQty() As Decimal
        Get
            Return cInPrePackageQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPrePackageQty <> Value Then
                cInPrePackageQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreQtyPerPackage() As Decimal
        Get
            Return cInPreQtyPerPackage
        End Get
        Set(ByVal Value As Decimal)
            If cInPreQtyPerPackage <> Value Then
                cInPreQtyPerPackage = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemColor() As String
        Get
            Return strInPreItemColor
        End Get
        Set(ByVal Value As String)
            If strInPreItemColor <> Value Then
                strInPreItemColor = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCode() As String
        Get
            Return strInPreItemCode
        End Get
        Set(ByVal Value As String)
            If strInPreItemCode <> Value Then
                strInPreItemCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemHSCode() As String
        Get
            Return strInPreItemHSCode
        End Get
        Set(ByVal Value As String)
            If strInPreItemHSCode <> Value Then
                strInPreItemHSCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocationNote() As String
        Get
            Return strLocationNote
        End Get
        Set(ByVal Value As String)
            If strLocationNote <> Value Then
                strLocationNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemStyleNo() As String
        Get
            Return strInPreItemStyleNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemStyleNo <> Value Then
                strInPreItemStyleNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemCodeNo() As String
        Get
            Return strInPreItemCodeNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemCodeNo <> Value Then
                strInPreItemCodeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Stored and saved like any other column; no method in this class reads it before saving or
    ''' deleting.
    ''' </summary>
    Public Property PreItemLock() As Integer
        Get
            Return lPreItemLock
        End Get
        Set(ByVal Value As Integer)
            If lPreItemLock <> Value Then
                lPreItemLock = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProductionDate() As Date
        Get
            Return dtProductionDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared including the time part. Moving ProductionDate from midnight to
            ' 08:00 on the same day counts as a change and marks a SAVED record CHANGED.
            If dtProductionDate <> Value Then
                dtProductionDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PackageName() As String
        Get
            Return strPackageName
        End Get
        Set(ByVal Value As String)
            If strPackageName <> Value Then
                strPackageName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPrePCSPerPallet() As Decimal
        Get
            Return cInPrePCSPerPallet
        End Get
        Set(ByVal Value As Decimal)
            If cInPrePCSPerPallet <> Value Then
                cInPrePCSPerPallet = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingProvinceNo() As String
        Get
            Return strWMSLoadingProvinceNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingProvinceNo <> Value Then
                strWMSLoadingProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingCityNo() As String
        Get
            Return strWMSLoadingCityNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingCityNo <> Value Then
                strWMSLoadingCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingAreaNo() As String
        Get
            Return strWMSLoadingAreaNo
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingAreaNo <> Value Then
                strWMSLoadingAreaNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSLoadingDestination() As String
        Get
            Return strWMSLoadingDestination
        End Get
        Set(ByVal Value As String)
            If strWMSLoadingDestination <> Value Then
                strWMSLoadingDestination = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryProvinceNo() As String
        Get
            Return strWMSDeliveryProvinceNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryProvinceNo <> Value Then
                strWMSDeliveryProvinceNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryCityNo() As String
        Get
            Return strWMSDeliveryCityNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryCityNo <> Value Then
                strWMSDeliveryCityNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryAreaNo() As String
        Get
            Return strWMSDeliveryAreaNo
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryAreaNo <> Value Then
                strWMSDeliveryAreaNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSDeliveryDestination() As String
        Get
            Return strWMSDeliveryDestination
        End Get
        Set(ByVal Value As String)
            If strWMSDeliveryDestination <> Value Then
                strWMSDeliveryDestination = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPickPersonNo() As String
        Get
            Return strInPreItemPickPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemPickPersonNo <> Value Then
                strInPreItemPickPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPickTel() As String
        Get
            Return strInPreItemPickTel
        End Get
        Set(ByVal Value As String)
            If strInPreItemPickTel <> Value Then
                strInPreItemPickTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverPersonNo() As String
        Get
            Return strInPreItemDeliverPersonNo
        End Get
        Set(ByVal Value As String)
            If strInPreItemDeliverPersonNo <> Value Then
                strInPreItemDeliverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverTel() As String
        Get
            Return strInPreItemDeliverTel
        End Get
        Set(ByVal Value As String)
            If strInPreItemDeliverTel <> Value Then
                strInPreItemDeliverTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreInstancyType() As Integer
        Get
            Return lInPreInstancyType
        End Get
        Set(ByVal Value As Integer)
            If lInPreInstancyType <> Value Then
                lInPreInstancyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPicDate() As Date
        Get
            Return dtInPreItemPicDate
        End Get
        Set(ByVal Value As Date)
            If dtInPreItemPicDate <> Value Then
                dtInPreItemPicDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemDeliverDate() As Date
        Get
            Return dtInPreItemDeliverDate
        End Get
        Set(ByVal Value As Date)
            If dtInPreItemDeliverDate <> Value Then
                dtInPreItemDeliverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property GoType() As Integer
        Get
            Return lGoType
        End Get
        Set(ByVal Value As Integer)
            If lGoType <> Value Then
                lGoType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ReadyItemQty, InPreItemPlanQty and ReadyItemPkgQty are Integer, while InPreItemQty and
    ''' InPrePackageQty are Decimal, so these three hold whole numbers only.
    ''' </summary>
    Public Property ReadyItemQty() As Integer
        Get
            Return lReadyItemQty
        End Get
        Set(ByVal Value As Integer)
            If lReadyItemQty <> Value Then
                lReadyItemQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemPlanQty() As Integer
        Get
            Return lInPreItemPlanQty
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemPlanQty <> Value Then
                lInPreItemPlanQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReadyItemPkgQty() As Integer
        Get
            Return lReadyItemPkgQty
        End Get
        Set(ByVal Value As Integer)
            If lReadyItemPkgQty <> Value Then
                lReadyItemPkgQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ExpiryDate() As Date
        Get
            Return dtExpiryDate
        End Get
        Set(ByVal Value As Date)
            If dtExpiryDate <> Value Then
                dtExpiryDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch1No() As String
        Get
            Return strInPreItemMatch1No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch1No <> Value Then
                strInPreItemMatch1No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2No() As String
        Get
            Return strInPreItemMatch2No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch2No <> Value Then
                strInPreItemMatch2No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch3No() As String
        Get
            Return strInPreItemMatch3No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch3No <> Value Then
                strInPreItemMatch3No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch4No() As String
        Get
            Return strInPreItemMatch4No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch4No <> Value Then
                strInPreItemMatch4No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch5No() As String
        Get
            Return strInPreItemMatch5No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch5No <> Value Then
                strInPreItemMatch5No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch6No() As String
        Get
            Return strInPreItemMatch6No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch6No <> Value Then
                strInPreItemMatch6No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch7No() As String
        Get
            Return strInPreItemMatch7No
        End Get
        Set(ByVal Value As String)
            If strInPreItemMatch7No <> Value Then
                strInPreItemMatch7No = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MTProcessID() As Integer
        Get
            Return lMTProcessID
        End Get
        Set(ByVal Value As Integer)
            If lMTProcessID <> Value Then
                lMTProcessID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch1Type() As Integer
        Get
            Return lInPreItemMatch1Type
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemMatch1Type <> Value Then
                lInPreItemMatch1Type = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemMatch2Type() As Integer
        Get
            Return lInPreItemMatch2Type
        End Get
        Set(ByVal Value As Integer)
            If lInPreItemMatch2Type <> Value Then
                lInPreItemMatch2Type = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemLossQty() As Decimal
        Get
            Return cInPreItemLossQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemLossQty <> Value Then
                cInPreItemLossQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemLossWt() As Decimal
        Get
            Return cInPreItemLossWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemLossWt <> Value Then
                cInPreItemLossWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemBrokenQty() As Decimal
        Get
            Return cInPreItemBrokenQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemBrokenQty <> Value Then
                cInPreItemBrokenQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemActualLossQty() As Decimal
        Get
            Return cInPreItemActualLossQty
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemActualLossQty <> Value Then
                cInPreItemActualLossQty = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreItemActualLossWt() As Decimal
        Get
            Return cInPreItemActualLossWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreItemActualLossWt <> Value Then
                cInPreItemActualLossWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreCompensationWt() As Decimal
        Get
            Return cInPreCompensationWt
        End Get
        Set(ByVal Value As Decimal)
            If cInPreCompensationWt <> Value Then
                cInPreCompensationWt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InPreCompensationAmount() As Decimal
        Get
            Return cInPreCompensationAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInPreCompensationAmount <> Value Then
                cInPreCompensationAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ItemCode() As String
        Get
            Return strItemCode
        End Get
        Set(ByVal Value As String)
            If strItemCode <> Value Then
                strItemCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderCount() As Decimal
        Get
            Return cOrderCount
        End Get
        Set(ByVal Value As Decimal)
            If cOrderCount <> Value Then
                cOrderCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            Return lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrgCountryNo() As String
        Get
            Return strOrgCountryNo
        End Get
        Set(ByVal Value As String)
            If strOrgCountryNo <> Value Then
                strOrgCountryNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestCountryNo() As String
        Get
            Return strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo <> Value Then
                strDestCountryNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Destination() As String
        Get
            Return strDestination
        End Get
        Set(ByVal Value As String)
            If strDestination <> Value Then
                strDestination = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DutyMode() As String
        Get
            Return strDutyMode
        End Get
        Set(ByVal Value As String)
            If strDutyMode <> Value Then
                strDutyMode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HSCode() As String
        Get
            Return strHSCode
        End Get
        Set(ByVal Value As String)
            If strHSCode <> Value Then
                strHSCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNameE() As String
        Get
            Return strCargoNameE
        End Get
        Set(ByVal Value As String)
            If strCargoNameE <> Value Then
                strCargoNameE = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderMark() As String
        Get
            Return strOrderMark
        End Get
        Set(ByVal Value As String)
            If strOrderMark <> Value Then
                strOrderMark = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' ********************************************************************************
    ' Summary:  从DB装载信息
    ' Parameters:
    '           lKey        - (Integer/ByVal/Optional=-1) 读取数据的Key
    ' Returns: True / False
    ' ********************************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' A runtime error raised after this point jumps to ErrorHandler, so failures come back as
        ' a False result rather than as an exception reaching the caller.
        On Error GoTo ErrorHandler

        ' -- 输入数据检查
        If lKey < 0 Then lKey = lInPreItemID
        ' With no argument the object's own ID is used. A cleared or new object has ID -1, so the
        ' call returns False here without touching the fields or the error message.
        If lKey < 0 Then
            Exit Function
        End If

        LoadFromDB = False
        ' The connection is tested on each call, so a connection that dropped after SetService is
        ' reported here with a fixed message rather than surfacing from the query. If G_objService
        ' is Nothing, this member access raises an error that also lands in ErrorHandler.
        If G_objService.DB_IsConnect = True Then
            ' LoadDataFromDB returns False when no row has the key. For example, an object holding
            ' row 42 that calls LoadFromDB(99) when row 99 does not exist ends up cleared with ID
            ' -1, so row 42's values are gone from memory as well.
            If LoadDataFromDB(lKey) = True Then
                ' The ID is set only after a successful read, so a failed load never leaves the
                ' object pointing at the requested key.
                lInPreItemID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            ' The message is set before the jump, and the handler appends to it, so this text
            ' comes first in ErrorMessage.
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' The fields were assigned directly, bypassing the property setters, so ChangeObjStatus
        ' never ran. Setting SAVED here marks the in-memory values as matching the row.
        lObjStatus = SysObjStatusConstants.STATUS_SAVED

        ' Without this exit, a successful load would fall through into ErrorHandler and clear the
        ' fields it just filled.
        Exit Function

' A missing row or no connection lands here. Every field is cleared, the ID becomes -1 and the
' status NEW, so the caller loses whatever the object held before. The return value stays False.
ErrorHandler:
        ClearData()
        ' The runtime error text is appended, not assigned, and no method here clears strErrorMsg
        ' on success. ErrorMessage can therefore still hold text from an earlier call, so test the
        ' Boolean result, not the message.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ' ********************************************************************************
    ' Summary:  从数据库拷贝一个新的对象
    ' Parameters:
    '           lKey        - (Integer/ByVal/Optional=-1) 读取数据的Key
    ' Returns: True / False
    ' ********************************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key rule as LoadFromDB: no argument means this object's ID, and -1 returns False
        ' with no message.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            Exit Function
        End If
        ' When the key is this object's own ID and nothing is unsaved, the in-memory values
        ' already match the row. No reload happens; as on the reload path, the ID drops to -1 and
        ' the status flips to NEW.
        If lKey = lInPreItemID And lObjStatus = SysObjStatusConstants.STATUS_SAVED Then
            ' For example, an object holding row 42 as SAVED and called with CopyFromDB() keeps
            ' its values and becomes ID -1 and NEW. A following SaveToDB inserts a second row,
            ' whose new ID, say 57, replaces the -1, and row 42 is not touched.
            lInPreItemID = -1
            lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True
        End If
        ' A different key goes through a full load, and so does the same key with a NEW or CHANGED
        ' status, which discards any pending edits. LoadFromDB marks the object SAVED on success,
        ' and the next two lines turn it into an unsaved copy with ID -1. A later SaveToDB then
        ' inserts a new row instead of updating the source row. On failure LoadFromDB has already
        ' cleared every field.
        If Me.LoadFromDB(lKey) = True Then
            ' For example, an object holding row 42 with unsaved edits that calls CopyFromDB(7)
            ' loses those edits, takes row 7's values and ends with ID -1. Nothing is written to
            ' either row until SaveToDB runs.
            lInPreItemID = -1
            lObjStatus = SysObjStatusConstants.STATUS_NEW
            Return True
        Else
            ' CopyFromDB adds no text of its own here. Any explanation of the failure was appended
            ' by LoadFromDB, which has also cleared the object.
            Return False
        End If
    End Function

    ' ********************************************************************************
    ' Summary:  保存数据信息到DB
    ' Parameters:
    ' Returns: True / False
    ' ********************************************************************************
    Public Function SaveToDB() As Boolean
        ' As in LoadFromDB, errors are caught and turned into a False result. Unlike LoadFromDB, a
        ' failed save leaves every field in place, so the caller can correct values and call
        ' SaveToDB again.
        On Error GoTo ErrorHandler
        Dim strSql As String

        ' Every branch needs a live connection. Without one, nothing is written and the status is
        ' unchanged.
        If G_objService.DB_IsConnect = True Then
            ' The status alone picks the action. NEW inserts, CHANGED updates every column, and
            ' SAVED writes nothing but still returns True. Any other status, including DELETED,
            ' ends with an error message and False. This class never sets DELETED itself; only the
            ' ObjStatus setter can.
            Select Case lObjStatus
                Case SysObjStatusConstants.STATUS_NEW
                    ' The insert text is built inside the protected region. An error while
                    ' building it, such as one from SB_FormatSQLString, lands in ErrorHandler
                    ' before anything is sent, and the status stays NEW.
                    strSql = GetInsertSQL()
                    ' GetInsertSQL leaves InPreItemID out, so the database assigns it and
                    ' DB_GetInsertID hands it back. Only a value above zero counts as success.
                    ' Otherwise the status stays NEW and the field keeps the returned value, so
                    ' calling SaveToDB again attempts another insert.
                    lInPreItemID = G_objService.DB_GetInsertID(strSql, False)
                    If lInPreItemID > 0 Then
                        lObjStatus = SysObjStatusConstants.STATUS_SAVED
                        SaveToDB = True
                    Else
                        ' After a failed insert, the ID can be 0, which is not below zero.
                        ' LoadFromDB or Delete called without a key would then query key 0 instead
                        ' of rejecting the call early.
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.STATUS_CHANGED
                    ' The update text reflects the fields at this moment, so every setter call
                    ' made before SaveToDB is included, whether or not it changed the row's
                    ' meaning.
                    strSql = GetUpdateSQL()
                    ' The update rewrites all columns from the fields, not only the changed ones,
                    ' and finds the row by lInPreItemID. The status returns to SAVED only when
                    ' DB_ExecUpdateSQL reports True. On False it stays CHANGED, so a retry updates
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                        lObjStatus = SysObjStatusConstants.STATUS_SAVED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If
                Case SysObjStatusConstants.STATUS_SAVED
                    SaveToDB = True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' Without this exit, a successful save would fall through into ErrorHandler and append
        ' runtime error text to the message.
        Exit Function

ErrorHandler:
        ' The handler changes neither the fields nor the status. A failed update therefore leaves
        ' the record CHANGED with its edits intact, ready for another attempt.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ' ********************************************************************************
    ' Summary:  删除DB的数据
    ' Parameters:
    '           lKey        - (Integer/ByVal/Optional=-1) 读取数据的Key
    ' Returns: True / False
    ' ********************************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Errors after this point append their text in ErrorHandler. The checks that fail before
        ' any delete statement runs set their own message and exit directly.
        On Error GoTo ErrorHandler
        Dim strSql As String

        ' With no argument the object's own ID is used. An unsaved or cleared object has -1 and is
        ' rejected with a message before any database access.
        If lKey < 0 Then lKey = lInPreItemID
        If lKey < 0 Then
            Delete = False
            ' This assignment replaces whatever strErrorMsg held instead of appending to it,
            ' unlike the handlers, which append.
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' The row is read before the delete statement runs, so a key with no row stops here with
        ' an error message and nothing is deleted. The read overwrites this object's fields with
        ' that row's values, even when lKey differs from the object's own ID. Those values stay in
        ' place if the delete statement later fails.
        If LoadDataFromDB(lKey) = False Then
            ' Assigning this fixed message overwrites any runtime error text LoadDataFromDB
            ' appended, so only this message remains in ErrorMessage.
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If
        ' The key and status follow the loaded row, so the fields always belong to the key held.
        lInPreItemID = lKey
        ' Setting SAVED here discards the status the object had before. For example, an object
        ' holding unsaved edits of row 42 that calls Delete(7) loses those edits, and after a
        ' successful delete it holds neither row.
        lObjStatus = SysObjStatusConstants.STATUS_SAVED
        ' The connection is tested only after the read has already gone through G_objService. If
        ' it fails here, the object is left holding the loaded row as SAVED, and nothing is
        ' deleted.
        If G_objService.DB_IsConnect = True Then
            ' Only the WMSInPreItem row with this key is removed; this method issues no statement
            ' for any other table.
            strSql = "Delete From WMSInPreItem Where InPreItemID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) = True Then
                lObjStatus = SysObjStatusConstants.STATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' On this path the object keeps the loaded row's values, the ID lKey and SAVED
                ' status. Calling Delete() without a key retries the same row, and SaveToDB would
                ' write nothing.
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If

        ' After a successful delete the object is reset to NEW with ID -1 and default values.
        ' Calling Delete or LoadFromDB again without a key then returns False, and SaveToDB would
        ' insert the cleared values as a new row.
        ClearData()
        ' Without this exit, a successful delete would fall through into ErrorHandler and append
        ' to the message after the object has been cleared.
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function

    ' ********************************************************************************
    ' Summary:  从DB装载信息
    ' Parameters:
    '           lKey        - (Integer/ByVal) 读取数据的Key
    ' Returns: True / False
    ' ********************************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Fills every field except lInPreItemID from the row with this key and leaves the status
        ' alone; callers set both. Delete also uses it to confirm the row exists before removing
        ' it.
        On Error GoTo ErrorHandler
        ' rs stays Nothing if DB_ExecSelectSQL fails, which is why the handler tests it before
        ' trying to close it.
        Dim rs As Recordset
        Dim strSql As String

        ' lKey is an Integer, so concatenating it into the statement yields only digits and an
        ' optional minus sign.
        strSql = "Select * From WMSInPreItem Where InPreItemID= " & lKey
        ' Select * returns every column, and each one is then read by name. The order of columns
        ' in the table therefore does not matter, but every name read below must exist.
        rs = G_objService.DB_ExecSelectSQL(strSql, False)
        ' When no row has this key, the method returns False and leaves every field as it was.
        If rs.EOF Then
            LoadDataFromDB = False
            ' The recordset is closed on each exit path: here when no row is found, after the
            ' reads, and in the handler.
            rs.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column is read by name, so the result set must contain every column listed. Integer
        ' and Decimal fields go through SB_MyVal, text through SB_MyTrim and dates through
        ' DB_MyDate.
        lInPreMainID = G_objService.SB_MyVal(rs.Fields("InPreMainID").Value)
        lInItemID = G_objService.SB_MyVal(rs.Fields("InItemID").Value)
        lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
        lBomID = G_objService.SB_MyVal(rs.Fields("BomID").Value)
        lInPreItemOut2ID = G_objService.SB_MyVal(rs.Fields("InPreItemOut2ID").Value)
        lInPreItemOut1ID = G_objService.SB_MyVal(rs.Fields("InPreItemOut1ID").Value)
        lInPreItemOut3ID = G_objService.SB_MyVal(rs.Fields("InPreItemOut3ID").Value)
        lExpressID = G_objService.SB_MyVal(rs.Fields("ExpressID").Value)
        lInPreItemType = G_objService.SB_MyVal(rs.Fields("InPreItemType").Value)
        ' Decimal columns go through the same SB_MyVal call as the Integer ones. The result is
        ' stored in a Decimal field, so fractional values are kept in memory.
        cInPreItemQty = G_objService.SB_MyVal(rs.Fields("InPreItemQty").Value)
        cInPreItemPri = G_objService.SB_MyVal(rs.Fields("InPreItemPri").Value)
        cInPreItemAmount = G_objService.SB_MyVal(rs.Fields("InPreItemAmount").Value)
        strInPreItemCargoNo = G_objService.SB_MyTrim(rs.Fields("InPreItemCargoNo").Value)
        strInPreItemCargoName = G_objService.SB_MyTrim(rs.Fields("InPreItemCargoName").Value)
        strInPreItemCargoModel = G_objService.SB_MyTrim(rs.Fields("InPreItemCargoModel").Value)
        strInPreItemDesc = G_objService.SB_MyTrim(rs.Fields("InPreItemDesc").Value)
        strInPreItemNote = G_objService.SB_MyTrim(rs.Fields("InPreItemNote").Value)
        lInPreItemStatus = G_objService.SB_MyVal(rs.Fields("InPreItemStatus").Value)
        cInPreItemLength = G_objService.SB_MyVal(rs.Fields("InPreItemLength").Value)
        cInPreItemWidth = G_objService.SB_MyVal(rs.Fields("InPreItemWidth").Value)
        cInPreItemHeight = G_objService.SB_MyVal(rs.Fields("InPreItemHeight").Value)
        cInPreItemVolumn = G_objService.SB_MyVal(rs.Fields("InPreItemVolumn").Value)
        cInPreItemNetWt = G_objService.SB_MyVal(rs.Fields("InPreItemNetWt").Value)
        cInPreItemWeight = G_objService.SB_MyVal(rs.Fields("InPreItemWeight").Value)
        cInPreItemTolWt = G_objService.SB_MyVal(rs.Fields("InPreItemTolWt").Value)
        cInPreItemTolVol = G_objService.SB_MyVal(rs.Fields("InPreItemTolVol").Value)
        lInPrePackageID = G_objService.SB_MyVal(rs.Fields("InPrePackageID").Value)
        cInPrePackageQty = G_objService.SB_MyVal(rs.Fields("InPrePackageQty").Value)
        cInPreQtyPerPackage = G_objService.SB_MyVal(rs.Fields("InPreQtyPerPackage").Value)
        strInPreItemColor = G_objService.SB_MyTrim(rs.Fields("InPreItemColor").Value)
        strInPreItemCode = G_objService.SB_MyTrim(rs.Fields("InPreItemCode").Value)
        strInPreItemHSCode = G_objService.SB_MyTrim(rs.Fields("InPreItemHSCode").Value)
        strLocationNote = G_objService.SB_MyTrim(rs.Fields("LocationNote").Value)
        strInPreItemStyleNo = G_objService.SB_MyTrim(rs.Fields("InPreItemStyleNo").Value)
        strInPreItemCodeNo = G_objService.SB_MyTrim(rs.Fields("InPreItemCodeNo").Value)
        lPreItemLock = G_objService.SB_MyVal(rs.Fields("PreItemLock").Value)
        ' Date columns go through DB_MyDate instead of SB_MyVal. This is the same set of columns
        ' that GetInsertSQL and GetUpdateSQL write with a date format.
        dtProductionDate = G_objService.DB_MyDate(rs.Fields("ProductionDate").Value)
        strPackageName = G_objService.SB_MyTrim(rs.Fields("PackageName").Value)
        cInPrePCSPerPallet = G_objService.SB_MyVal(rs.Fields("InPrePCSPerPallet").Value)
        strWMSLoadingProvinceNo = G_objService.SB_MyTrim(rs.Fields("WMSLoadingProvinceNo").Value)
        strWMSLoadingCityNo = G_objService.SB_MyTrim(rs.Fields("WMSLoadingCityNo").Value)
        strWMSLoadingAreaNo = G_objService.SB_MyTrim(rs.Fields("WMSLoadingAreaNo").Value)
        strWMSLoadingDestination = G_objService.SB_MyTrim(rs.Fields("WMSLoadingDestination").Value)
        strWMSDeliveryProvinceNo = G_objService.SB_MyTrim(rs.Fields("WMSDeliveryProvinceNo").Value)
        strWMSDeliveryCityNo = G_objService.SB_MyTrim(rs.Fields("WMSDeliveryCityNo").Value)
        strWMSDeliveryAreaNo = G_objService.SB_MyTrim(rs.Fields("WMSDeliveryAreaNo").Value)
        strWMSDeliveryDestination = G_objService.SB_MyTrim(rs.Fields("WMSDeliveryDestination").Value)
        strInPreItemPickPersonNo = G_objService.SB_MyTrim(rs.Fields("InPreItemPickPersonNo").Value)
        strInPreItemPickTel = G_objService.SB_MyTrim(rs.Fields("InPreItemPickTel").Value)
        strInPreItemDeliverPersonNo = G_objService.SB_MyTrim(rs.Fields("InPreItemDeliverPersonNo").Value)
        strInPreItemDeliverTel = G_objService.SB_MyTrim(rs.Fields("InPreItemDeliverTel").Value)
        lInPreInstancyType = G_objService.SB_MyVal(rs.Fields("InPreInstancyType").Value)
        dtInPreItemPicDate = G_objService.DB_MyDate(rs.Fields("InPreItemPicDate").Value)
        dtInPreItemDeliverDate = G_objService.DB_MyDate(rs.Fields("InPreItemDeliverDate").Value)
        lGoType = G_objService.SB_MyVal(rs.Fields("GoType").Value)
        lReadyItemQty = G_objService.SB_MyVal(rs.Fields("ReadyItemQty").Value)
        lInPreItemPlanQty = G_objService.SB_MyVal(rs.Fields("InPreItemPlanQty").Value)
        lReadyItemPkgQty = G_objService.SB_MyVal(rs.Fields("ReadyItemPkgQty").Value)
        dtExpiryDate = G_objService.DB_MyDate(rs.Fields("ExpiryDate").Value)
        strInPreItemMatch1No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch1No").Value)
        strInPreItemMatch2No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch2No").Value)
        strInPreItemMatch3No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch3No").Value)
        strInPreItemMatch4No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch4No").Value)
        strInPreItemMatch5No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch5No").Value)
        strInPreItemMatch6No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch6No").Value)
        strInPreItemMatch7No = G_objService.SB_MyTrim(rs.Fields("InPreItemMatch7No").Value)
        lMTProcessID = G_objService.SB_MyVal(rs.Fields("MTProcessID").Value)
        lInPreItemMatch1Type = G_objService.SB_MyVal(rs.Fields("InPreItemMatch1Type").Value)
        lInPreItemMatch2Type = G_objService.SB_MyVal(rs.Fields("InPreItemMatch2Type").Value)
        cInPreItemLossQty = G_objService.SB_MyVal(rs.Fields("InPreItemLossQty").Value)
        cInPreItemLossWt = G_objService.SB_MyVal(rs.Fields("InPreItemLossWt").Value)
        cInPreItemBrokenQty = G_objService.SB_MyVal(rs.Fields("InPreItemBrokenQty").Value)
        cInPreItemActualLossQty = G_objService.SB_MyVal(rs.Fields("InPreItemActualLossQty").Value)
        cInPreItemActualLossWt = G_objService.SB_MyVal(rs.Fields("InPreItemActualLossWt").Value)
        cInPreCompensationWt = G_objService.SB_MyVal(rs.Fields("InPreCompensationWt").Value)
        cInPreCompensationAmount = G_objService.SB_MyVal(rs.Fields("InPreCompensationAmount").Value)
        strItemCode = G_objService.SB_MyTrim(rs.Fields("ItemCode").Value)
        cOrderCount = G_objService.SB_MyVal(rs.Fields("OrderCount").Value)
        lUnitType = G_objService.SB_MyVal(rs.Fields("UnitType").Value)
        lCurrencyType = G_objService.SB_MyVal(rs.Fields("CurrencyType").Value)
        strOrgCountryNo = G_objService.SB_MyTrim(rs.Fields("OrgCountryNo").Value)
        strDestCountryNo = G_objService.SB_MyTrim(rs.Fields("DestCountryNo").Value)
        strDestination = G_objService.SB_MyTrim(rs.Fields("Destination").Value)
        strDutyMode = G_objService.SB_MyTrim(rs.Fields("DutyMode").Value)
        strHSCode = G_objService.SB_MyTrim(rs.Fields("HSCode").Value)
        strCargoNameC = G_objService.SB_MyTrim(rs.Fields("CargoNameC").Value)
        strCargoNameE = G_objService.SB_MyTrim(rs.Fields("CargoNameE").Value)
        strOrderMark = G_objService.SB_MyTrim(rs.Fields("OrderMark").Value)

        ' A normal return leaves the result True, which was set before the fields were read.
        rs.Close()
        Exit Function
ErrorHandler:
        ' The text is appended here. LoadFromDB appends its own text after it, while Delete
        ' replaces the whole message with a fixed one.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' ADODB raises an error when Close is called on a recordset that is already closed, so the
        ' state is checked first.
        If Not rs Is Nothing Then
            If rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
        End If
        Exit Function
    End Function

    ' ********************************************************************************
    ' Summary:  更新操作的SQL语句
    ' Parameters: none
    ' Returns: SQL语句
    ' ********************************************************************************
    Public Function GetUpdateSQL() As String
        Dim strSql As String

        ' Every column except InPreItemID is rewritten from the current fields, whether or not it
        ' changed. After the update the whole row matches this object, including fields still at
        ' their ClearData defaults.
        strSql = "Update WMSInPreItem Set "
        ' Each line adds "Column =value,". An Integer field still at its ClearData default
        ' produces, for example, "InPreMainID =-1,".
        strSql = strSql & "InPreMainID =" & lInPreMainID & ","
        strSql = strSql & "InItemID =" & lInItemID & ","
        strSql = strSql & "OrderBillID =" & lOrderBillID & ","
        strSql = strSql & "HBillID =" & lHBillID & ","
        strSql = strSql & "BomID =" & lBomID & ","
        strSql = strSql & "InPreItemOut2ID =" & lInPreItemOut2ID & ","
        strSql = strSql & "InPreItemOut1ID =" & lInPreItemOut1ID & ","
        strSql = strSql & "InPreItemOut3ID =" & lInPreItemOut3ID & ","
        strSql = strSql & "ExpressID =" & lExpressID & ","
        strSql = strSql & "InPreItemType =" & lInPreItemType & ","
        ' Decimal values are turned into text using the current culture's number format. The
        ' statement therefore expects a culture whose decimal separator is a period; there, 2.5 is
        ' written as "InPreItemQty =2.5,".
        strSql = strSql & "InPreItemQty =" & cInPreItemQty & ","
        strSql = strSql & "InPreItemPri =" & cInPreItemPri & ","
        strSql = strSql & "InPreItemAmount =" & cInPreItemAmount & ","
        ' Text fields pass through SB_FormatSQLString and are then wrapped in single quotes added
        ' here, so the quotes come from this line and not from that call.
        strSql = strSql & "InPreItemCargoNo ='" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSql = strSql & "InPreItemCargoName ='" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSql = strSql & "InPreItemCargoModel ='" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSql = strSql & "InPreItemDesc ='" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSql = strSql & "InPreItemNote ='" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSql = strSql & "InPreItemStatus =" & lInPreItemStatus & ","
        strSql = strSql & "InPreItemLength =" & cInPreItemLength & ","
        strSql = strSql & "InPreItemWidth =" & cInPreItemWidth & ","
        strSql = strSql & "InPreItemHeight =" & cInPreItemHeight & ","
        strSql = strSql & "InPreItemVolumn =" & cInPreItemVolumn & ","
        strSql = strSql & "InPreItemNetWt =" & cInPreItemNetWt & ","
        strSql = strSql & "InPreItemWeight =" & cInPreItemWeight & ","
        strSql = strSql & "InPreItemTolWt =" & cInPreItemTolWt & ","
        strSql = strSql & "InPreItemTolVol =" & cInPreItemTolVol & ","
        strSql = strSql & "InPrePackageID =" & lInPrePackageID & ","
        strSql = strSql & "InPrePackageQty =" & cInPrePackageQty & ","
        strSql = strSql & "InPreQtyPerPackage =" & cInPreQtyPerPackage & ","
        strSql = strSql & "InPreItemColor ='" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSql = strSql & "InPreItemCode ='" & G_objService.SB_FormatSQLString(strInPreItemCode) & "',"
        strSql = strSql & "InPreItemHSCode ='" & G_objService.SB_FormatSQLString(strInPreItemHSCode) & "',"
        strSql = strSql & "LocationNote ='" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSql = strSql & "InPreItemStyleNo ='" & G_objService.SB_FormatSQLString(strInPreItemStyleNo) & "',"
        strSql = strSql & "InPreItemCodeNo ='" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "',"
        strSql = strSql & "PreItemLock =" & lPreItemLock & ","
        ' "HH" gives a 24-hour clock, so 3:05 PM is written as 15:05:00. The same format is used
        ' for every date column here and in GetInsertSQL.
        strSql = strSql & "ProductionDate ='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "PackageName ='" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSql = strSql & "InPrePCSPerPallet =" & cInPrePCSPerPallet & ","
        strSql = strSql & "WMSLoadingProvinceNo ='" & G_objService.SB_FormatSQLString(strWMSLoadingProvinceNo) & "',"
        strSql = strSql & "WMSLoadingCityNo ='" & G_objService.SB_FormatSQLString(strWMSLoadingCityNo) & "',"
        strSql = strSql & "WMSLoadingAreaNo ='" & G_objService.SB_FormatSQLString(strWMSLoadingAreaNo) & "',"
        strSql = strSql & "WMSLoadingDestination ='" & G_objService.SB_FormatSQLString(strWMSLoadingDestination) & "',"
        strSql = strSql & "WMSDeliveryProvinceNo ='" & G_objService.SB_FormatSQLString(strWMSDeliveryProvinceNo) & "',"
        strSql = strSql & "WMSDeliveryCityNo ='" & G_objService.SB_FormatSQLString(strWMSDeliveryCityNo) & "',"
        strSql = strSql & "WMSDeliveryAreaNo ='" & G_objService.SB_FormatSQLString(strWMSDeliveryAreaNo) & "',"
        strSql = strSql & "WMSDeliveryDestination ='" & G_objService.SB_FormatSQLString(strWMSDeliveryDestination) & "',"
        strSql = strSql & "InPreItemPickPersonNo ='" & G_objService.SB_FormatSQLString(strInPreItemPickPersonNo) & "',"
        strSql = strSql & "InPreItemPickTel ='" & G_objService.SB_FormatSQLString(strInPreItemPickTel) & "',"
        strSql = strSql & "InPreItemDeliverPersonNo ='" & G_objService.SB_FormatSQLString(strInPreItemDeliverPersonNo) & "',"
        strSql = strSql & "InPreItemDeliverTel ='" & G_objService.SB_FormatSQLString(strInPreItemDeliverTel) & "',"
        strSql = strSql & "InPreInstancyType =" & lInPreInstancyType & ","
        ' Unset dates are written in updates as well as inserts. An update therefore overwrites a
        ' stored date with the ClearData default if the field was never loaded or set.
        strSql = strSql & "InPreItemPicDate ='" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "InPreItemDeliverDate ='" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "GoType =" & lGoType & ","
        strSql = strSql & "ReadyItemQty =" & lReadyItemQty & ","
        strSql = strSql & "InPreItemPlanQty =" & lInPreItemPlanQty & ","
        strSql = strSql & "ReadyItemPkgQty =" & lReadyItemPkgQty & ","
        strSql = strSql & "ExpiryDate ='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "InPreItemMatch1No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch1No) & "',"
        strSql = strSql & "InPreItemMatch2No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch2No) & "',"
        strSql = strSql & "InPreItemMatch3No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch3No) & "',"
        strSql = strSql & "InPreItemMatch4No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch4No) & "',"
        strSql = strSql & "InPreItemMatch5No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch5No) & "',"
        strSql = strSql & "InPreItemMatch6No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch6No) & "',"
        strSql = strSql & "InPreItemMatch7No ='" & G_objService.SB_FormatSQLString(strInPreItemMatch7No) & "',"
        strSql = strSql & "MTProcessID =" & lMTProcessID & ","
        strSql = strSql & "InPreItemMatch1Type =" & lInPreItemMatch1Type & ","
        strSql = strSql & "InPreItemMatch2Type =" & lInPreItemMatch2Type & ","
        strSql = strSql & "InPreItemLossQty =" & cInPreItemLossQty & ","
        strSql = strSql & "InPreItemLossWt =" & cInPreItemLossWt & ","
        strSql = strSql & "InPreItemBrokenQty =" & cInPreItemBrokenQty & ","
        strSql = strSql & "InPreItemActualLossQty =" & cInPreItemActualLossQty & ","
        strSql = strSql & "InPreItemActualLossWt =" & cInPreItemActualLossWt & ","
        strSql = strSql & "InPreCompensationWt =" & cInPreCompensationWt & ","
        strSql = strSql & "InPreCompensationAmount =" & cInPreCompensationAmount & ","
        strSql = strSql & "ItemCode ='" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSql = strSql & "OrderCount =" & cOrderCount & ","
        strSql = strSql & "UnitType =" & lUnitType & ","
        strSql = strSql & "CurrencyType =" & lCurrencyType & ","
        strSql = strSql & "OrgCountryNo ='" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSql = strSql & "DestCountryNo ='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSql = strSql & "Destination ='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql = strSql & "DutyMode ='" & G_objService.SB_FormatSQLString(strDutyMode) & "',"
        strSql = strSql & "HSCode ='" & G_objService.SB_FormatSQLString(strHSCode) & "',"
        strSql = strSql & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSql = strSql & "CargoNameE ='" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        ' The last column has no trailing comma because the Where clause follows, and that clause
        ' begins with a space.
        strSql = strSql & "OrderMark ='" & G_objService.SB_FormatSQLString(strOrderMark) & "'"
        ' The row is selected only by lInPreItemID, so an update lands on the row this object was
        ' loaded from or inserted as, unless the ID was reassigned through its setter.
        strSql = strSql & " Where InPreItemID =" & lInPreItemID
        ' GetUpdateSQL only builds the text and executes nothing. Called on an object with ID -1,
        ' it ends in "Where InPreItemID =-1", which matches only a row with that ID.
        GetUpdateSQL = strSql
    End Function

    ' ********************************************************************************
    ' Summary:  插入操作的SQL语句
    ' Parameters: none
    ' Returns: SQL语句
    ' ********************************************************************************
    Public Function GetInsertSQL() As String
        Dim strSql As String

        ' The column list and the value list below must stay in the same order and the same count,
        ' 89 each. InPreItemID is not listed because the database assigns it. Adding a column
        ' means adding it to both lists at matching positions, and also to GetUpdateSQL,
        ' LoadDataFromDB, ClearData and as a field with its property.
        strSql = "Insert Into WMSInPreItem ("
        ' Each column name carries its own trailing comma, except OrderMark at the end, which
        ' closes the list.
        strSql = strSql & "InPreMainID,"
        strSql = strSql & "InItemID,"
        strSql = strSql & "OrderBillID,"
        strSql = strSql & "HBillID,"
        strSql = strSql & "BomID,"
        strSql = strSql & "InPreItemOut2ID,"
        strSql = strSql & "InPreItemOut1ID,"
        strSql = strSql & "InPreItemOut3ID,"
        strSql = strSql & "ExpressID,"
        strSql = strSql & "InPreItemType,"
        strSql = strSql & "InPreItemQty,"
        strSql = strSql & "InPreItemPri,"
        strSql = strSql & "InPreItemAmount,"
        strSql = strSql & "InPreItemCargoNo,"
        strSql = strSql & "InPreItemCargoName,"
        strSql = strSql & "InPreItemCargoModel,"
        strSql = strSql & "InPreItemDesc,"
        strSql = strSql & "InPreItemNote,"
        strSql = strSql & "InPreItemStatus,"
        strSql = strSql & "InPreItemLength,"
        strSql = strSql & "InPreItemWidth,"
        strSql = strSql & "InPreItemHeight,"
        strSql = strSql & "InPreItemVolumn,"
        strSql = strSql & "InPreItemNetWt,"
        strSql = strSql & "InPreItemWeight,"
        strSql = strSql & "InPreItemTolWt,"
        strSql = strSql & "InPreItemTolVol,"
        strSql = strSql & "InPrePackageID,"
        strSql = strSql & "InPrePackageQty,"
        strSql = strSql & "InPreQtyPerPackage,"
        strSql = strSql & "InPreItemColor,"
        strSql = strSql & "InPreItemCode,"
        strSql = strSql & "InPreItemHSCode,"
        strSql = strSql & "LocationNote,"
        strSql = strSql & "InPreItemStyleNo,"
        strSql = strSql & "InPreItemCodeNo,"
        strSql = strSql & "PreItemLock,"
        strSql = strSql & "ProductionDate,"
        strSql = strSql & "PackageName,"
        strSql = strSql & "InPrePCSPerPallet,"
        strSql = strSql & "WMSLoadingProvinceNo,"
        strSql = strSql & "WMSLoadingCityNo,"
        strSql = strSql & "WMSLoadingAreaNo,"
        strSql = strSql & "WMSLoadingDestination,"
        strSql = strSql & "WMSDeliveryProvinceNo,"
        strSql = strSql & "WMSDeliveryCityNo,"
        strSql = strSql & "WMSDeliveryAreaNo,"
        strSql = strSql & "WMSDeliveryDestination,"
        strSql = strSql & "InPreItemPickPersonNo,"
        strSql = strSql & "InPreItemPickTel,"
        strSql = strSql & "InPreItemDeliverPersonNo,"
        strSql = strSql & "InPreItemDeliverTel,"
        strSql = strSql & "InPreInstancyType,"
        strSql = strSql & "InPreItemPicDate,"
        strSql = strSql & "InPreItemDeliverDate,"
        strSql = strSql & "GoType,"
        strSql = strSql & "ReadyItemQty,"
        strSql = strSql & "InPreItemPlanQty,"
        strSql = strSql & "ReadyItemPkgQty,"
        strSql = strSql & "ExpiryDate,"
        strSql = strSql & "InPreItemMatch1No,"
        strSql = strSql & "InPreItemMatch2No,"
        strSql = strSql & "InPreItemMatch3No,"
        strSql = strSql & "InPreItemMatch4No,"
        strSql = strSql & "InPreItemMatch5No,"
        strSql = strSql & "InPreItemMatch6No,"
        strSql = strSql & "InPreItemMatch7No,"
        strSql = strSql & "MTProcessID,"
        strSql = strSql & "InPreItemMatch1Type,"
        strSql = strSql & "InPreItemMatch2Type,"
        strSql = strSql & "InPreItemLossQty,"
        strSql = strSql & "InPreItemLossWt,"
        strSql = strSql & "InPreItemBrokenQty,"
        strSql = strSql & "InPreItemActualLossQty,"
        strSql = strSql & "InPreItemActualLossWt,"
        strSql = strSql & "InPreCompensationWt,"
        strSql = strSql & "InPreCompensationAmount,"
        strSql = strSql & "ItemCode,"
        strSql = strSql & "OrderCount,"
        strSql = strSql & "UnitType,"
        strSql = strSql & "CurrencyType,"
        strSql = strSql & "OrgCountryNo,"
        strSql = strSql & "DestCountryNo,"
        strSql = strSql & "Destination,"
        strSql = strSql & "DutyMode,"
        strSql = strSql & "HSCode,"
        strSql = strSql & "CargoNameC,"
        strSql = strSql & "CargoNameE,"
        strSql = strSql & "OrderMark"
        ' Values follow the column order above exactly. Text goes through SB_FormatSQLString
        ' inside single quotes, Integer and Decimal values are written bare, and dates are written
        ' as quoted text in the form yyyy-MM-dd HH:mm:ss.
        strSql = strSql & ") Values("
        ' Integer and Decimal values are written bare in the same way as in GetUpdateSQL, so the
        ' same number-format expectation applies to the Decimal values here.
        strSql = strSql & lInPreMainID & ","
        strSql = strSql & lInItemID & ","
        strSql = strSql & lOrderBillID & ","
        strSql = strSql & lHBillID & ","
        strSql = strSql & lBomID & ","
        strSql = strSql & lInPreItemOut2ID & ","
        strSql = strSql & lInPreItemOut1ID & ","
        strSql = strSql & lInPreItemOut3ID & ","
        strSql = strSql & lExpressID & ","
        strSql = strSql & lInPreItemType & ","
        strSql = strSql & cInPreItemQty & ","
        strSql = strSql & cInPreItemPri & ","
        strSql = strSql & cInPreItemAmount & ","
        ' As in GetUpdateSQL, the single quotes around each text value are added here, and
        ' SB_FormatSQLString handles what goes between them.
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoName) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemCargoModel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemDesc) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemNote) & "',"
        strSql = strSql & lInPreItemStatus & ","
        strSql = strSql & cInPreItemLength & ","
        strSql = strSql & cInPreItemWidth & ","
        strSql = strSql & cInPreItemHeight & ","
        strSql = strSql & cInPreItemVolumn & ","
        strSql = strSql & cInPreItemNetWt & ","
        strSql = strSql & cInPreItemWeight & ","
        strSql = strSql & cInPreItemTolWt & ","
        strSql = strSql & cInPreItemTolVol & ","
        strSql = strSql & lInPrePackageID & ","
        strSql = strSql & cInPrePackageQty & ","
        strSql = strSql & cInPreQtyPerPackage & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemColor) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemHSCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strLocationNote) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemStyleNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemCodeNo) & "',"
        strSql = strSql & lPreItemLock & ","
        ' A date left at the ClearData default is written as '1900-01-01 00:00:00'. Unset dates
        ' are therefore stored as that value rather than as NULL.
        strSql = strSql & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPackageName) & "',"
        strSql = strSql & cInPrePCSPerPallet & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSLoadingProvinceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSLoadingCityNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSLoadingAreaNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSLoadingDestination) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryProvinceNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryCityNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryAreaNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWMSDeliveryDestination) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemPickPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemPickTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemDeliverPersonNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemDeliverTel) & "',"
        strSql = strSql & lInPreInstancyType & ","
        strSql = strSql & "'" & Format(dtInPreItemPicDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & Format(dtInPreItemDeliverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & lGoType & ","
        strSql = strSql & lReadyItemQty & ","
        strSql = strSql & lInPreItemPlanQty & ","
        strSql = strSql & lReadyItemPkgQty & ","
        strSql = strSql & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch1No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch2No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch3No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch4No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch5No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch6No) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInPreItemMatch7No) & "',"
        strSql = strSql & lMTProcessID & ","
        strSql = strSql & lInPreItemMatch1Type & ","
        strSql = strSql & lInPreItemMatch2Type & ","
        strSql = strSql & cInPreItemLossQty & ","
        strSql = strSql & cInPreItemLossWt & ","
        strSql = strSql & cInPreItemBrokenQty & ","
        strSql = strSql & cInPreItemActualLossQty & ","
        strSql = strSql & cInPreItemActualLossWt & ","
        strSql = strSql & cInPreCompensationWt & ","
        strSql = strSql & cInPreCompensationAmount & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strItemCode) & "',"
        strSql = strSql & cOrderCount & ","
        strSql = strSql & lUnitType & ","
        strSql = strSql & lCurrencyType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDutyMode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHSCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        ' The last value has no trailing comma; the closing parenthesis comes next.
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strOrderMark) & "'"
        ' The closing parenthesis matches the one opened before the value list. Dropping it, or a
        ' value, breaks the statement for every insert.
        strSql = strSql & ")"
        ' GetInsertSQL only builds the text. SaveToDB passes it to DB_GetInsertID, which runs it
        ' and returns the new ID.
        GetInsertSQL = strSql
    End Function

    ' ********************************************************************************
    ' Summary:  清空数据信息
    ' Parameters:
    '           bCopy       - (Boolean/ByVal/Optional=False) 是否拷贝时调用
    ' Returns: none
    ' ********************************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to the state of a record not yet in the database: NEW status and ID -1. Reference
        ' IDs become -1, type, status, quantity and amount fields 0, strings "" and dates
        ' 1900-01-01. strErrorMsg is not reset here.
        lObjStatus = SysObjStatusConstants.STATUS_NEW
        ' With ID -1, LoadFromDB, CopyFromDB and Delete called without a key all stop before any
        ' database access. For example, an object loaded from row 42 and then cleared inserts its
        ' default values as a new row at the next SaveToDB, and row 42 is left as it was.
        lInPreItemID = -1
        lInPreMainID = -1
        lInItemID = -1
        lOrderBillID = -1
        lHBillID = -1
        lBomID = -1
        lInPreItemOut2ID = -1
        lInPreItemOut1ID = -1
        lInPreItemOut3ID = -1
        lExpressID = -1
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
        cInPreItemLength = 0
        cInPreItemWidth = 0
        cInPreItemHeight = 0
        cInPreItemVolumn = 0
        cInPreItemNetWt = 0
        cInPreItemWeight = 0
        cInPreItemTolWt = 0
        cInPreItemTolVol = 0
        ' The package ID takes -1 like the reference IDs above, even though the quantities next to
        ' it take 0.
        lInPrePackageID = -1
        cInPrePackageQty = 0
        cInPreQtyPerPackage = 0
        strInPreItemColor = ""
        strInPreItemCode = ""
        strInPreItemHSCode = ""
        strLocationNote = ""
        strInPreItemStyleNo = ""
        strInPreItemCodeNo = ""
        lPreItemLock = 0
        ' Date cannot be Nothing, so 1900-01-01 marks a date that was never set. It is saved in
        ' that form by both SQL builders.
        dtProductionDate = CDate("1900-01-01")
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
        strInPreItemPickPersonNo = ""
        strInPreItemPickTel = ""
        strInPreItemDeliverPersonNo = ""
        strInPreItemDeliverTel = ""
        lInPreInstancyType = 0
        ' Every Date field gets the same 1900-01-01 default, so any date still equal to it after a
        ' load or before a save was either never set or was stored as that value.
        dtInPreItemPicDate = CDate("1900-01-01")
        dtInPreItemDeliverDate = CDate("1900-01-01")
        lGoType = 0
        lReadyItemQty = 0
        lInPreItemPlanQty = 0
        lReadyItemPkgQty = 0
        dtExpiryDate = CDate("1900-01-01")
        strInPreItemMatch1No = ""
        strInPreItemMatch2No = ""
        strInPreItemMatch3No = ""
        strInPreItemMatch4No = ""
        strInPreItemMatch5No = ""
        strInPreItemMatch6No = ""
        strInPreItemMatch7No = ""
        ' MTProcessID takes -1, while the match type fields that follow take 0.
        lMTProcessID = -1
        lInPreItemMatch1Type = 0
        lInPreItemMatch2Type = 0
        cInPreItemLossQty = 0
        cInPreItemLossWt = 0
        cInPreItemBrokenQty = 0
        cInPreItemActualLossQty = 0
        cInPreItemActualLossWt = 0
        cInPreCompensationWt = 0
        cInPreCompensationAmount = 0
        strItemCode = ""
        cOrderCount = 0
        lUnitType = 0
        lCurrencyType = 0
        strOrgCountryNo = ""
        strDestCountryNo = ""
        strDestination = ""
        strDutyMode = ""
        strHSCode = ""
        strCargoNameC = ""
        strCargoNameE = ""
        ' strErrorMsg and G_objService are not touched, so a cleared object keeps its accumulated
        ' message and its service.
        strOrderMark = ""
    End Sub

    ' ********************************************************************************
    ' Summary:  置缺省值
    ' Parameters: none
    ' Returns: none
    ' ********************************************************************************
    Private Sub SetDefaultNew()
        ' A fresh object is therefore NEW with ID -1, so its first SaveToDB inserts.
        Call ClearData()
    End Sub

    ' ********************************************************************************
    ' Summary:  置Touch状态
    ' Parameters: none
    ' Returns: none
    ' ********************************************************************************
    Private Sub ChangeObjStatus()
        ' Only a SAVED record moves to CHANGED. A NEW record stays NEW so SaveToDB still inserts
        ' it, and CHANGED stays CHANGED. DELETED is left alone, which keeps SaveToDB rejecting it.
        Select Case lObjStatus
            ' A NEW record has no row yet, so it must stay NEW to be inserted rather than updated.
            Case SysObjStatusConstants.STATUS_NEW
            Case SysObjStatusConstants.STATUS_CHANGED
            Case SysObjStatusConstants.STATUS_SAVED
                ' For example, after loading row 42 with InPreItemQty 3, setting it to 5 moves the
                ' record to CHANGED. Setting it back to 3 leaves it CHANGED, so SaveToDB still
                ' runs a full update even though the values match the row again.
                lObjStatus = SysObjStatusConstants.STATUS_CHANGED
            ' A DELETED status is left unchanged, so a record in that state stays rejected by
            ' SaveToDB however many setters are called.
            Case SysObjStatusConstants.STATUS_DELETED
        End Select
    End Sub
End Class
