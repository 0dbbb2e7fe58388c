' Keeps one row of the OMSLSOrderItem table in memory, reads and writes it through G_objService,
' and tracks whether the in-memory copy differs from the stored row. A new object starts cleared,
' in New status with ID -1. LoadFromDB fills the fields through LoadDataFromDB and marks the
' object Normal. Property setters then move it from Normal to Update through ChangeObjStatus.
' SaveToDB uses that status to choose between the INSERT from GetInsertSQL, the UPDATE from
' GetUpdateSQL, or doing nothing. The status, the key and the error text are the state shared by
' all these methods, and a connected service must be in place before any of them touches the
' database.
Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' One instance holds one order item row; the OMSLSOrderItemID key and the object status together
''' decide which SQL statement SaveToDB sends.
''' </summary>
Public Class OMSLSOrderItem
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Read by SaveToDB to pick INSERT (New), UPDATE (Update) or no database call (Normal); any
    ''' other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Failure paths append to this text rather than replacing it, except where a literal message
    ''' is assigned; ClearData does not reset it, so text can build up over several failed calls.
    ''' </summary>
    Private strErrorMsg As String '错误处理
    ''' <summary>
    ''' -1 means the object has no stored row yet; LoadFromDB, CopyFromDB and Delete fall back to
    ''' this value when they are given no key.
    ''' </summary>
    Private lOMSLSOrderItemID As Integer 'OMSLSOrderItemID
    ''' <summary>
    ''' ClearData sets this to -1, not 0, so a cleared object that is inserted writes -1 into the
    ''' OMSLSOrderID column unless the caller sets it first.
    ''' </summary>
    Private lOMSLSOrderID As Integer 'OMSLSOrderID
    Private strCargoNo As String 'CargoNo
    ''' <summary>
    ''' Decimal and Integer fields are written into SQL unquoted in their default string form;
    ''' ClearData resets all of them to 0.
    ''' </summary>
    Private cUnitPrice As Decimal 'UnitPrice
    Private cAmount As Decimal 'Amount
    Private cTolAmount As Decimal 'TolAmount
    Private strCargoNameE As String 'CargoNameE
    Private strMatnrNo As String 'MatnrNo
    Private cRalUnitPrice As Decimal 'RalUnitPrice
    Private cRalQty As Decimal 'RalQty
    Private cPerUnitPrice As Decimal 'PerUnitPrice
    Private cPerTotalAmount As Decimal 'PerTotalAmount
    Private strHSCODE As String 'HSCODE
    Private cOrderQty As Decimal 'OrderQty
    Private cShippedQty As Decimal 'ShippedQty
    Private cNoTransQty As Decimal 'NoTransQty
    Private cOrderWT As Decimal 'OrderWT
    Private cOrderVol As Decimal 'OrderVol
    Private lUnitType As Integer 'UnitType
    Private strCargoName As String 'CargoName
    Private strGRemarks As String 'GRemarks
    ''' <summary>
    ''' ClearData sets every date field to 1900-01-01, and that value is written as-is on insert or
    ''' update when a date is left unset.
    ''' </summary>
    Private dtMakingDate As Date 'MakingDate
    Private strMakingPersonNo As String 'MakingPersonNo
    Private dtLatestDate As Date 'LatestDate
    Private strLatestPersonNo As String 'LatestPersonNo
    Private cOrderNetWT As Decimal 'OrderNetWT
    Private cBatch As Decimal 'Batch
    Private dtProductionDate As Date 'ProductionDate
    Private dtExpiryDate As Date 'ExpiryDate
    Private strPOSONo As String 'POSONo
    Private cOutQty As Decimal 'OutQty
    Private cOutWT As Decimal 'OutWT
    Private cOutVol As Decimal 'OutVol
    Private strDNSNNo As String 'DNSNNo
    Private strOrgCountryNo As String 'OrgCountryNo
    Private strUNMark As String 'UNMark
    Private lCurrencyType As Integer 'CurrencyType
    Private strUNo As String 'UNo
    ''' <summary>
    ''' Like OMSLSOrderID, ClearData defaults this to -1 rather than 0.
    ''' </summary>
    Private lOMSOrderItemID As Integer 'OMSOrderItemID
    Private strPackageNo As String 'PackageNo
    Private strclassNo As String 'classNo
    Private strInvoCode As String 'InvoCode
    Private lISCusflag As Integer 'ISCusflag
    Private strShipmentNumber As String 'ShipmentNumber
    Private strDeliveryNumber As String 'DeliveryNumber
    Private strNOVELLID As String 'NOVELLID
    Private strItemNo As String 'ItemNo
    Private strDestCountryNo As String 'DestCountryNo
    Private strDestination As String 'Destination
    Private strDutyModeNo As String 'DutyModeNo

    ''' <summary>
    ''' SetDefaultNew runs ClearData, so every fresh instance starts in New status with ID -1, and
    ''' its first SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub

    '设置DB服务联结
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is stored only when DB_IsConnect reports a live connection; on False,
        ' G_objService keeps whatever it held before.
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '对象状态属性
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' This sets the status directly and skips ChangeObjStatus, so a caller can force
            ' Update on a Normal object to make SaveToDB write it, or set a status that SaveToDB
            ' rejects.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '错误信息属性
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    'OMSLSOrderItemID属性(OMSLSOrderItemID)
    Public Property OMSLSOrderItemID() As Integer
        Get
            OMSLSOrderItemID = lOMSLSOrderItemID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other setter, this one does not call ChangeObjStatus. Changing only the
            ' key leaves the status alone, and a later UPDATE targets the new key.
            lOMSLSOrderItemID = Value
        End Set
    End Property
    'OMSLSOrderID属性(OMSLSOrderID)
    Public Property OMSLSOrderID() As Integer
        Get
            OMSLSOrderID = lOMSLSOrderID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter below compares before assigning, so writing the current value again
            ' leaves the status alone. Only a real change calls ChangeObjStatus, which turns
            ' Normal into Update.
            If lOMSLSOrderID <> Value Then
                lOMSLSOrderID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'CargoNo属性(CargoNo)
    Public Property CargoNo() As String
        Get
            CargoNo = strCargoNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing on a field
            ' that holds "" counts as no change and does not flag the object.
            If strCargoNo <> Value Then
                strCargoNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'UnitPrice属性(UnitPrice)
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'Amount属性(Amount)
    Public Property Amount() As Decimal
        Get
            Amount = cAmount
        End Get
        Set(ByVal Value As Decimal)
            If cAmount <> Value Then
                cAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'TolAmount属性(TolAmount)
    Public Property TolAmount() As Decimal
        Get
            TolAmount = cTolAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTolAmount <> Value Then
                cTolAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'CargoNameE属性(CargoNameE)
    Public Property CargoNameE() As String
        Get
            CargoNameE = strCargoNameE
        End Get
        Set(ByVal Value As String)
            If strCargoNameE <> Value Then
                strCargoNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'MatnrNo属性(MatnrNo)
    Public Property MatnrNo() As String
        Get
            MatnrNo = strMatnrNo
        End Get
        Set(ByVal Value As String)
            If strMatnrNo <> Value Then
                strMatnrNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'RalUnitPrice属性(RalUnitPrice)
    Public Property RalUnitPrice() As Decimal
        Get
            RalUnitPrice = cRalUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cRalUnitPrice <> Value Then
                cRalUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'RalQty属性(RalQty)
    Public Property RalQty() As Decimal
        Get
            RalQty = cRalQty
        End Get
        Set(ByVal Value As Decimal)
            If cRalQty <> Value Then
                cRalQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'PerUnitPrice属性(PerUnitPrice)
    Public Property PerUnitPrice() As Decimal
        Get
            PerUnitPrice = cPerUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cPerUnitPrice <> Value Then
                cPerUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'PerTotalAmount属性(PerTotalAmount)
    Public Property PerTotalAmount() As Decimal
        Get
            PerTotalAmount = cPerTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPerTotalAmount <> Value Then
                cPerTotalAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'HSCODE属性(HSCODE)
    Public Property HSCODE() As String
        Get
            HSCODE = strHSCODE
        End Get
        Set(ByVal Value As String)
            If strHSCODE <> Value Then
                strHSCODE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OrderQty属性(OrderQty)
    Public Property OrderQty() As Decimal
        Get
            OrderQty = cOrderQty
        End Get
        Set(ByVal Value As Decimal)
            If cOrderQty <> Value Then
                cOrderQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'ShippedQty属性(ShippedQty)
    Public Property ShippedQty() As Decimal
        Get
            ShippedQty = cShippedQty
        End Get
        Set(ByVal Value As Decimal)
            If cShippedQty <> Value Then
                cShippedQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NoTransQty属性(NoTransQty)
    Public Property NoTransQty() As Decimal
        Get
            NoTransQty = cNoTransQty
        End Get
        Set(ByVal Value As Decimal)
            If cNoTransQty <> Value Then
                cNoTransQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OrderWT属性(OrderWT)
    Public Property OrderWT() As Decimal
        Get
            OrderWT = cOrderWT
        End Get
        Set(ByVal Value As Decimal)
            If cOrderWT <> Value Then
                cOrderWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OrderVol属性(OrderVol)
    Public Property OrderVol() As Decimal
        Get
            OrderVol = cOrderVol
        End Get
        Set(ByVal Value As Decimal)
            If cOrderVol <> Value Then
                cOrderVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'UnitType属性(UnitType)
    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'CargoName属性(CargoName)
    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'GRemarks属性(GRemarks)
    Public Property GRemarks() As String
        Get
            GRemarks = strGRemarks
        End Get
        Set(ByVal Value As String)
            If strGRemarks <> Value Then
                strGRemarks = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'MakingDate属性(MakingDate)
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare by full value including time, so changing only the time of day still
            ' flags the object for update.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'MakingPersonNo属性(MakingPersonNo)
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
    'LatestDate属性(LatestDate)
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'LatestPersonNo属性(LatestPersonNo)
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OrderNetWT属性(OrderNetWT)
    Public Property OrderNetWT() As Decimal
        Get
            OrderNetWT = cOrderNetWT
        End Get
        Set(ByVal Value As Decimal)
            If cOrderNetWT <> Value Then
                cOrderNetWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'Batch属性(Batch)
    Public Property Batch() As Decimal
        Get
            Batch = cBatch
        End Get
        Set(ByVal Value As Decimal)
            If cBatch <> Value Then
                cBatch = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'ProductionDate属性(ProductionDate)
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
    'ExpiryDate属性(ExpiryDate)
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
    'POSONo属性(POSONo)
    Public Property POSONo() As String
        Get
            POSONo = strPOSONo
        End Get
        Set(ByVal Value As String)
            If strPOSONo <> Value Then
                strPOSONo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OutQty属性(OutQty)
    Public Property OutQty() As Decimal
        Get
            OutQty = cOutQty
        End Get
        Set(ByVal Value As Decimal)
            If cOutQty <> Value Then
                cOutQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OutWT属性(OutWT)
    Public Property OutWT() As Decimal
        Get
            OutWT = cOutWT
        End Get
        Set(ByVal Value As Decimal)
            If cOutWT <> Value Then
                cOutWT = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OutVol属性(OutVol)
    Public Property OutVol() As Decimal
        Get
            OutVol = cOutVol
        End Get
        Set(ByVal Value As Decimal)
            If cOutVol <> Value Then
                cOutVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'DNSNNo属性(DNSNNo)
    Public Property DNSNNo() As String
        Get
            DNSNNo = strDNSNNo
        End Get
        Set(ByVal Value As String)
            If strDNSNNo <> Value Then
                strDNSNNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OrgCountryNo属性(OrgCountryNo)
    Public Property OrgCountryNo() As String
        Get
            OrgCountryNo = strOrgCountryNo
        End Get
        Set(ByVal Value As String)
            If strOrgCountryNo <> Value Then
                strOrgCountryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'UNMark属性(UNMark)
    Public Property UNMark() As String
        Get
            UNMark = strUNMark
        End Get
        Set(ByVal Value As String)
            If strUNMark <> Value Then
                strUNMark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'CurrencyType属性(CurrencyType)
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'UNo属性(UNo)
    Public Property UNo() As String
        Get
            UNo = strUNo
        End Get
        Set(ByVal Value As String)
            If strUNo <> Value Then
                strUNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'OMSOrderItemID属性(OMSOrderItemID)
    Public Property OMSOrderItemID() As Integer
        Get
            OMSOrderItemID = lOMSOrderItemID
        End Get
        Set(ByVal Value As Integer)
            If lOMSOrderItemID <> Value Then
                lOMSOrderItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'PackageNo属性(PackageNo)
    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo <> Value Then
                strPackageNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'classNo属性(classNo)
    Public Property classNo() As String
        Get
            classNo = strclassNo
        End Get
        Set(ByVal Value As String)
            If strclassNo <> Value Then
                strclassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'InvoCode属性(InvoCode)
    Public Property InvoCode() As String
        Get
            InvoCode = strInvoCode
        End Get
        Set(ByVal Value As String)
            If strInvoCode <> Value Then
                strInvoCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'ISCusflag属性(ISCusflag)
    Public Property ISCusflag() As Integer
        Get
            ISCusflag = lISCusflag
        End Get
        Set(ByVal Value As Integer)
            If lISCusflag <> Value Then
                lISCusflag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'ShipmentNumber属性(ShipmentNumber)
    Public Property ShipmentNumber() As String
        Get
            ShipmentNumber = strShipmentNumber
        End Get
        Set(ByVal Value As String)
            If strShipmentNumber <> Value Then
                strShipmentNumber = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'DeliveryNumber属性(DeliveryNumber)
    Public Property DeliveryNumber() As String
        Get
            DeliveryNumber = strDeliveryNumber
        End Get
        Set(ByVal Value As String)
            If strDeliveryNumber <> Value Then
                strDeliveryNumber = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'NOVELLID属性(NOVELLID)
    Public Property NOVELLID() As String
        Get
            NOVELLID = strNOVELLID
        End Get
        Set(ByVal Value As String)
            If strNOVELLID <> Value Then
                strNOVELLID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'ItemNo属性(ItemNo)
    Public Property ItemNo() As String
        Get
            ItemNo = strItemNo
        End Get
        Set(ByVal Value As String)
            If strItemNo <> Value Then
                strItemNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'DestCountryNo属性(DestCountryNo)
    Public Property DestCountryNo() As String
        Get
            DestCountryNo = strDestCountryNo
        End Get
        Set(ByVal Value As String)
            If strDestCountryNo <> Value Then
                strDestCountryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'Destination属性(Destination)
    Public Property Destination() As String
        Get
            Destination = strDestination
        End Get
        Set(ByVal Value As String)
            If strDestination <> Value Then
                strDestination = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'DutyModeNo属性(DutyModeNo)
    Public Property DutyModeNo() As String
        Get
            DutyModeNo = strDutyModeNo
        End Get
        Set(ByVal Value As String)
            If strDutyModeNo <> Value Then
                strDutyModeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '自数据库取一笔资料到物件
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '===执行结果===
        'True:成功
        'False:失败
        On Error GoTo L1

        ' A negative argument, including the default -1, means reload this object's own key; 0 is
        ' accepted as a real key.
        If lKey < 0 Then
            'KEY=负值时,自定义KEY赋值
            lKey = lOMSLSOrderItemID
        End If
        ' A new or cleared object still has ID -1 here. It returns False before any database
        ' access, without clearing fields or touching the error text.
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        ' G_objService is called here without a null check, so SetService (or some other
        ' assignment of the service) must have happened first.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB has already overwritten the fields when it returns True; the key is
            ' then stored so later SaveToDB updates target this row.
            If LoadDataFromDB(lKey) Then
                'DB取资料成功
                lOMSLSOrderItemID = lKey
                '物件的状态设定为初始状态
                LoadFromDB = True
            Else
                ' A missing row or a read error goes to the same cleanup as a lost connection, so
                ' the object is never left half-loaded after a failed load.
                GoTo L1
            End If
        Else
            ' This message replaces any earlier text rather than appending to it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status becomes Normal only after a full, successful read. The field writes inside
        ' LoadDataFromDB bypass the setters, so no Update flag is raised during loading.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNormal
        Exit Function
' The cleanup resets the object to New with ID -1, so a failed LoadFromDB discards whatever the
' object held before, including unsaved edits.
L1:
        '资料初始化
        Call ClearData()

        ' Adds the runtime error text, if any, after whatever message is already held.
        strErrorMsg = strErrorMsg + ErrorToString()
        ' Callers must check this result, because the object is blank after a failure.
        LoadFromDB = False
    End Function

    '复制数据库一笔资料到物件
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '===执行结果===
        'True:成功
        'False:失败

        If lKey < 0 Then
            'KEY=负值时,自定义KEY赋值
            lKey = lOMSLSOrderItemID
        End If

        'KEY=负数,错误返回
        If lKey < 0 Then
            ' Reached only when the argument was negative and the object has no key, for example a
            ' freshly constructed instance.
            CopyFromDB = False
            Exit Function
        End If

        ' When the key is this object's own and it is unchanged since loading or saving, nothing
        ' is reread. As on the reload path, the ID drops to -1 and the status becomes New, so the
        ' next SaveToDB inserts a second row with the same values. For the own key in any other
        ' status, the row is reloaded, which throws away unsaved edits.
        If lKey = lOMSLSOrderItemID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNormal Then
            '自已,并且初始状态,不处理
            lOMSLSOrderItemID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
            CopyFromDB = True

        Else
            ' LoadFromDB first sets the loaded key and Normal status, and both are overridden
            ' next. If it fails, LoadFromDB has already cleared the object, so the caller gets
            ' False and a blank New object.
            If LoadFromDB(lKey) Then
                '嵌入键值设定
                '物件的状态设定为新态
                lOMSLSOrderItemID = -1
                ' With ID -1 and New status, the next SaveToDB sends an INSERT built from the
                ' copied values, and the copy gets a new key.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
                CopyFromDB = True
            Else
                CopyFromDB = False
                Exit Function
            End If
        End If

    End Function

    '储存物件资料到资料库
    Public Function SaveToDB() As Boolean
        '===执行结果===
        'True:成功
        'False:失败
        On Error GoTo L1

        Dim strSQL As String

        ' Every branch that ends in an error goes through L1, which leaves the fields and status
        ' as they were, so the caller can fix them and call again.
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.enuNew
                    strSQL = GetInsertSQL()
                    ' The key is not part of the INSERT column list; the new key comes back from
                    ' DB_GetInsertID and is stored at once.
                    lOMSLSOrderItemID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as success. On failure the field keeps the
                    ' returned value and the status stays New, so calling again sends another
                    ' INSERT.
                    If lOMSLSOrderItemID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNormal
                        SaveToDB = True
                    Else
                        ' This message replaces any earlier text before L1 appends the runtime
                        ' error text.
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.enuUpdate
                    ' The UPDATE writes every column, not only the changed ones, and its WHERE
                    ' clause uses the key held now.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A Normal object is taken to match its row already, so no SQL is sent and the
                ' call reports success.
                Case CalvoBex.SysConst.SysObjStatusConstants.enuNormal
                    SaveToDB = True
                ' This covers the Delete status and any other value set through ObjStatus;
                ' SaveToDB never runs SQL for them.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        ' The status is left unchanged, so a failed Update stays Update and a later SaveToDB tries
        ' again.
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    '删除一笔资料
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '===执行结果===
        'True:成功
        'False:失败
        On Error GoTo L1

        ' Key resolution matches LoadFromDB: a negative argument falls back to this object's own
        ' ID, and 0 is treated as a real key.
        If lKey < 0 Then
            'KEY=负值时,自定义KEY赋值
            lKey = lOMSLSOrderItemID
        End If

        'KEY=负值,错误
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' This checks that the row exists and also copies it into this object's fields. Deleting
        ' another key therefore overwrites this object's data, and if the check fails, the message
        ' below replaces any text LoadDataFromDB appended.
        If Not LoadDataFromDB(lKey) Then
            Delete = False
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If

        Dim strSQL As String

        ' The connection is checked only after LoadDataFromDB has already used G_objService.
        If G_objService.DB_IsConnect() Then
            ' The key is concatenated as an integer, so exactly one row matches the WHERE clause.
            strSQL = "Delete From OMSLSOrderItem Where OMSLSOrderItemID= " & lKey
            If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                strErrorMsg = "删除数据错误!"
                GoTo L1
            Else
                ' The status becomes New ahead of ClearData, which sets New again and resets the
                ' ID to -1. The object then works as a blank new item.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
                Delete = True
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Example: Delete(42) on an object holding row 7 loads row 42 over the fields, deletes row
        ' 42, and leaves a cleared New object with ID -1.
        Call ClearData()

        Exit Function
L1:
        ' If the DELETE statement fails, the fields still hold the row loaded for the check, and
        ' the status is unchanged.
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    '自资料库取一笔资料的内部函数(指定KEY)[AS0105 OMSLSOrderItem]
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        ' Select * reads the row by name, column by column, so the table must still contain every
        ' column read below.
        strSQL = "Select * From OMSLSOrderItem "
        strSQL = strSQL & "Where OMSLSOrderItemID= " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' No matching row returns False without adding any text, so LoadFromDB's error text then
        ' holds only whatever ErrorToString gives.
        If rsData.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        ' The result is set to True before reading. A failed field read jumps to L0, which turns
        ' it back to False, and fields read before the failure keep their new values. Each column
        ' goes through a service helper chosen by field type: SB_MyVal for numbers, SB_MyTrim for
        ' strings and DB_MyDate for dates.
        LoadDataFromDB = True

        'OMSLSOrderID
        lOMSLSOrderID = G_objService.SB_MyVal(rsData.Fields("OMSLSOrderID").Value)
        'CargoNo
        strCargoNo = G_objService.SB_MyTrim(rsData.Fields("CargoNo").Value)
        'UnitPrice
        cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)
        'Amount
        cAmount = G_objService.SB_MyVal(rsData.Fields("Amount").Value)
        'TolAmount
        cTolAmount = G_objService.SB_MyVal(rsData.Fields("TolAmount").Value)
        'CargoNameE
        strCargoNameE = G_objService.SB_MyTrim(rsData.Fields("CargoNameE").Value)
        'MatnrNo
        strMatnrNo = G_objService.SB_MyTrim(rsData.Fields("MatnrNo").Value)
        'RalUnitPrice
        cRalUnitPrice = G_objService.SB_MyVal(rsData.Fields("RalUnitPrice").Value)
        'RalQty
        cRalQty = G_objService.SB_MyVal(rsData.Fields("RalQty").Value)
        'PerUnitPrice
        cPerUnitPrice = G_objService.SB_MyVal(rsData.Fields("PerUnitPrice").Value)
        'PerTotalAmount
        cPerTotalAmount = G_objService.SB_MyVal(rsData.Fields("PerTotalAmount").Value)
        'HSCODE
        strHSCODE = G_objService.SB_MyTrim(rsData.Fields("HSCODE").Value)
        'OrderQty
        cOrderQty = G_objService.SB_MyVal(rsData.Fields("OrderQty").Value)
        'ShippedQty
        cShippedQty = G_objService.SB_MyVal(rsData.Fields("ShippedQty").Value)
        'NoTransQty
        cNoTransQty = G_objService.SB_MyVal(rsData.Fields("NoTransQty").Value)
        'OrderWT
        cOrderWT = G_objService.SB_MyVal(rsData.Fields("OrderWT").Value)
        'OrderVol
        cOrderVol = G_objService.SB_MyVal(rsData.Fields("OrderVol").Value)
        'UnitType
        lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
        'CargoName
        strCargoName = G_objService.SB_MyTrim(rsData.Fields("CargoName").Value)
        'GRemarks
        strGRemarks = G_objService.SB_MyTrim(rsData.Fields("GRemarks").Value)
        'MakingDate
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        'MakingPersonNo
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        'LatestDate
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        'LatestPersonNo
        strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
        'OrderNetWT
        cOrderNetWT = G_objService.SB_MyVal(rsData.Fields("OrderNetWT").Value)
        'Batch
        cBatch = G_objService.SB_MyVal(rsData.Fields("Batch").Value)
        'ProductionDate
        dtProductionDate = G_objService.DB_MyDate(rsData.Fields("ProductionDate").Value)
        'ExpiryDate
        dtExpiryDate = G_objService.DB_MyDate(rsData.Fields("ExpiryDate").Value)
        'POSONo
        strPOSONo = G_objService.SB_MyTrim(rsData.Fields("POSONo").Value)
        'OutQty
        cOutQty = G_objService.SB_MyVal(rsData.Fields("OutQty").Value)
        'OutWT
        cOutWT = G_objService.SB_MyVal(rsData.Fields("OutWT").Value)
        'OutVol
        cOutVol = G_objService.SB_MyVal(rsData.Fields("OutVol").Value)
        'DNSNNo
        strDNSNNo = G_objService.SB_MyTrim(rsData.Fields("DNSNNo").Value)
        'OrgCountryNo
        strOrgCountryNo = G_objService.SB_MyTrim(rsData.Fields("OrgCountryNo").Value)
        'UNMark
        strUNMark = G_objService.SB_MyTrim(rsData.Fields("UNMark").Value)
        'CurrencyType
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        'UNo
        strUNo = G_objService.SB_MyTrim(rsData.Fields("UNo").Value)
        'OMSOrderItemID
        lOMSOrderItemID = G_objService.SB_MyVal(rsData.Fields("OMSOrderItemID").Value)
        'PackageNo
        strPackageNo = G_objService.SB_MyTrim(rsData.Fields("PackageNo").Value)
        'classNo
        strclassNo = G_objService.SB_MyTrim(rsData.Fields("classNo").Value)
        'InvoCode
        strInvoCode = G_objService.SB_MyTrim(rsData.Fields("InvoCode").Value)
        'ISCusflag
        lISCusflag = G_objService.SB_MyVal(rsData.Fields("ISCusflag").Value)
        'ShipmentNumber
        strShipmentNumber = G_objService.SB_MyTrim(rsData.Fields("ShipmentNumber").Value)
        'DeliveryNumber
        strDeliveryNumber = G_objService.SB_MyTrim(rsData.Fields("DeliveryNumber").Value)
        'NOVELLID
        strNOVELLID = G_objService.SB_MyTrim(rsData.Fields("NOVELLID").Value)
        'ItemNo
        strItemNo = G_objService.SB_MyTrim(rsData.Fields("ItemNo").Value)
        'DestCountryNo
        strDestCountryNo = G_objService.SB_MyTrim(rsData.Fields("DestCountryNo").Value)
        'Destination
        strDestination = G_objService.SB_MyTrim(rsData.Fields("Destination").Value)
        'DutyModeNo
        strDutyModeNo = G_objService.SB_MyTrim(rsData.Fields("DutyModeNo").Value)

        ' The fields are filled but the key and status are not touched here; LoadFromDB and Delete
        ' handle those.
        Exit Function
L0:
        ' Appends the runtime error text to any text already held.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
    End Function


    ' 取修改资料的SQL
    Public Function GetUpdateSQL() As String
        Dim strSQL As String
        ' Builds a single UPDATE that sets all 49 data columns from the fields; the key column is
        ' used only in the WHERE clause.
        strSQL = "Update OMSLSOrderItem Set "

        ' Numbers are written unquoted through string concatenation, for example OrderQty 12.5
        ' gives the text OrderQty =12.5.
        strSQL = strSQL & "OMSLSOrderID =" & lOMSLSOrderID & ","
        ' String values are passed through SB_FormatSQLString before they are placed inside single
        ' quotes.
        strSQL = strSQL & "CargoNo ='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "Amount =" & cAmount & ","
        strSQL = strSQL & "TolAmount =" & cTolAmount & ","
        strSQL = strSQL & "CargoNameE ='" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        strSQL = strSQL & "MatnrNo ='" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
        strSQL = strSQL & "RalUnitPrice =" & cRalUnitPrice & ","
        strSQL = strSQL & "RalQty =" & cRalQty & ","
        strSQL = strSQL & "PerUnitPrice =" & cPerUnitPrice & ","
        strSQL = strSQL & "PerTotalAmount =" & cPerTotalAmount & ","
        strSQL = strSQL & "HSCODE ='" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        strSQL = strSQL & "OrderQty =" & cOrderQty & ","
        strSQL = strSQL & "ShippedQty =" & cShippedQty & ","
        strSQL = strSQL & "NoTransQty =" & cNoTransQty & ","
        strSQL = strSQL & "OrderWT =" & cOrderWT & ","
        strSQL = strSQL & "OrderVol =" & cOrderVol & ","
        strSQL = strSQL & "UnitType =" & lUnitType & ","
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "GRemarks ='" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
        ' Dates use a fixed text pattern; the ClearData default becomes '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "OrderNetWT =" & cOrderNetWT & ","
        strSQL = strSQL & "Batch =" & cBatch & ","
        strSQL = strSQL & "ProductionDate ='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpiryDate ='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "POSONo ='" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & "OutQty =" & cOutQty & ","
        strSQL = strSQL & "OutWT =" & cOutWT & ","
        strSQL = strSQL & "OutVol =" & cOutVol & ","
        strSQL = strSQL & "DNSNNo ='" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
        strSQL = strSQL & "OrgCountryNo ='" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSQL = strSQL & "UNMark ='" & G_objService.SB_FormatSQLString(strUNMark) & "',"
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        strSQL = strSQL & "UNo ='" & G_objService.SB_FormatSQLString(strUNo) & "',"
        strSQL = strSQL & "OMSOrderItemID =" & lOMSOrderItemID & ","
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "classNo ='" & G_objService.SB_FormatSQLString(strclassNo) & "',"
        strSQL = strSQL & "InvoCode ='" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
        strSQL = strSQL & "ISCusflag =" & lISCusflag & ","
        strSQL = strSQL & "ShipmentNumber ='" & G_objService.SB_FormatSQLString(strShipmentNumber) & "',"
        strSQL = strSQL & "DeliveryNumber ='" & G_objService.SB_FormatSQLString(strDeliveryNumber) & "',"
        strSQL = strSQL & "NOVELLID ='" & G_objService.SB_FormatSQLString(strNOVELLID) & "',"
        strSQL = strSQL & "ItemNo ='" & G_objService.SB_FormatSQLString(strItemNo) & "',"
        strSQL = strSQL & "DestCountryNo ='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "Destination ='" & G_objService.SB_FormatSQLString(strDestination) & "',"
        ' The last column has no trailing comma, so any column added after it needs the comma
        ' moved.
        strSQL = strSQL & "DutyModeNo ='" & G_objService.SB_FormatSQLString(strDutyModeNo) & "'"

        ' Updates whatever key the object holds now, including one set through the
        ' OMSLSOrderItemID property without a load.
        strSQL = strSQL & " Where OMSLSOrderItemID =" & lOMSLSOrderItemID
        GetUpdateSQL = strSQL
    End Function
    ' 取新增主键值的SQL
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' SaveToDB runs this through DB_GetInsertID, which returns the new key; the key column is
        ' left out of the list.
        strSQL = "Insert Into OMSLSOrderItem ("

        ' The 49 column names here must stay in the same order as the 49 values built below, or
        ' values land in the wrong columns.
        strSQL = strSQL & "OMSLSOrderID,"
        strSQL = strSQL & "CargoNo,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "Amount,"
        strSQL = strSQL & "TolAmount,"
        strSQL = strSQL & "CargoNameE,"
        strSQL = strSQL & "MatnrNo,"
        strSQL = strSQL & "RalUnitPrice,"
        strSQL = strSQL & "RalQty,"
        strSQL = strSQL & "PerUnitPrice,"
        strSQL = strSQL & "PerTotalAmount,"
        strSQL = strSQL & "HSCODE,"
        strSQL = strSQL & "OrderQty,"
        strSQL = strSQL & "ShippedQty,"
        strSQL = strSQL & "NoTransQty,"
        strSQL = strSQL & "OrderWT,"
        strSQL = strSQL & "OrderVol,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "GRemarks,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "OrderNetWT,"
        strSQL = strSQL & "Batch,"
        strSQL = strSQL & "ProductionDate,"
        strSQL = strSQL & "ExpiryDate,"
        strSQL = strSQL & "POSONo,"
        strSQL = strSQL & "OutQty,"
        strSQL = strSQL & "OutWT,"
        strSQL = strSQL & "OutVol,"
        strSQL = strSQL & "DNSNNo,"
        strSQL = strSQL & "OrgCountryNo,"
        strSQL = strSQL & "UNMark,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "UNo,"
        strSQL = strSQL & "OMSOrderItemID,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "classNo,"
        strSQL = strSQL & "InvoCode,"
        strSQL = strSQL & "ISCusflag,"
        strSQL = strSQL & "ShipmentNumber,"
        strSQL = strSQL & "DeliveryNumber,"
        strSQL = strSQL & "NOVELLID,"
        strSQL = strSQL & "ItemNo,"
        strSQL = strSQL & "DestCountryNo,"
        strSQL = strSQL & "Destination,"
        ' The last column name has no comma, matching the last value.
        strSQL = strSQL & "DutyModeNo"
        strSQL = strSQL & ") Values("

        ' Values follow the column list one to one. Numbers are unquoted, and strings and dates
        ' are quoted in the same way as in GetUpdateSQL.
        strSQL = strSQL & "" & lOMSLSOrderID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
        strSQL = strSQL & "" & cUnitPrice & ","
        strSQL = strSQL & "" & cAmount & ","
        strSQL = strSQL & "" & cTolAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
        strSQL = strSQL & "" & cRalUnitPrice & ","
        strSQL = strSQL & "" & cRalQty & ","
        strSQL = strSQL & "" & cPerUnitPrice & ","
        strSQL = strSQL & "" & cPerTotalAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
        strSQL = strSQL & "" & cOrderQty & ","
        strSQL = strSQL & "" & cShippedQty & ","
        strSQL = strSQL & "" & cNoTransQty & ","
        strSQL = strSQL & "" & cOrderWT & ","
        strSQL = strSQL & "" & cOrderVol & ","
        strSQL = strSQL & "" & lUnitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
        ' For an item that was never given dates, all four date columns are inserted as
        ' '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "" & cOrderNetWT & ","
        strSQL = strSQL & "" & cBatch & ","
        strSQL = strSQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & "" & cOutQty & ","
        strSQL = strSQL & "" & cOutWT & ","
        strSQL = strSQL & "" & cOutVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNMark) & "',"
        strSQL = strSQL & "" & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNo) & "',"
        strSQL = strSQL & "" & lOMSOrderItemID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strclassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
        strSQL = strSQL & "" & lISCusflag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipmentNumber) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryNumber) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNOVELLID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItemNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestination) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyModeNo) & "'"

        ' Closes the Values list.
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    '将物件资料初始状态
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the object to the state of a fresh instance. Status is New and the three ID
        ' fields are -1, so the next SaveToDB inserts. strErrorMsg is not touched.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuNew
        'OMSLSOrderItemID
        lOMSLSOrderItemID = -1
        'OMSLSOrderID
        lOMSLSOrderID = -1
        'CargoNo
        strCargoNo = ""
        'UnitPrice
        cUnitPrice = 0
        'Amount
        cAmount = 0
        'TolAmount
        cTolAmount = 0
        'CargoNameE
        strCargoNameE = ""
        'MatnrNo
        strMatnrNo = ""
        'RalUnitPrice
        cRalUnitPrice = 0
        'RalQty
        cRalQty = 0
        'PerUnitPrice
        cPerUnitPrice = 0
        'PerTotalAmount
        cPerTotalAmount = 0
        'HSCODE
        strHSCODE = ""
        'OrderQty
        cOrderQty = 0
        'ShippedQty
        cShippedQty = 0
        'NoTransQty
        cNoTransQty = 0
        'OrderWT
        cOrderWT = 0
        'OrderVol
        cOrderVol = 0
        'UnitType
        lUnitType = 0
        'CargoName
        strCargoName = ""
        'GRemarks
        strGRemarks = ""
        'MakingDate
        dtMakingDate = CDate("1900-01-01")
        'MakingPersonNo
        strMakingPersonNo = ""
        'LatestDate
        dtLatestDate = CDate("1900-01-01")
        'LatestPersonNo
        strLatestPersonNo = ""
        'OrderNetWT
        cOrderNetWT = 0
        'Batch
        cBatch = 0
        'ProductionDate
        dtProductionDate = CDate("1900-01-01")
        'ExpiryDate
        dtExpiryDate = CDate("1900-01-01")
        'POSONo
        strPOSONo = ""
        'OutQty
        cOutQty = 0
        'OutWT
        cOutWT = 0
        'OutVol
        cOutVol = 0
        'DNSNNo
        strDNSNNo = ""
        'OrgCountryNo
        strOrgCountryNo = ""
        'UNMark
        strUNMark = ""
        'CurrencyType
        lCurrencyType = 0
        'UNo
        strUNo = ""
        'OMSOrderItemID
        lOMSOrderItemID = -1
        'PackageNo
        strPackageNo = ""
        'classNo
        strclassNo = ""
        'InvoCode
        strInvoCode = ""
        'ISCusflag
        lISCusflag = 0
        'ShipmentNumber
        strShipmentNumber = ""
        'DeliveryNumber
        strDeliveryNumber = ""
        'NOVELLID
        strNOVELLID = ""
        'ItemNo
        strItemNo = ""
        'DestCountryNo
        strDestCountryNo = ""
        'Destination
        strDestination = ""
        'DutyModeNo
        strDutyModeNo = ""

    End Sub

    ''' <summary>
    ''' Called only from the constructor, so a new instance begins with the ClearData defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        '设定对象为新增态

        '资料初始化
        Call ClearData()
    End Sub

    '设定对象状态
    Private Sub ChangeObjStatus()
        ' Only Normal changes (to Update). New stays New so the first save still inserts, Update
        ' stays Update, and Delete stays Delete, which SaveToDB rejects.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.enuNew
                '新对象
            Case CalvoBex.SysConst.SysObjStatusConstants.enuUpdate
                '更新态的对象
            Case CalvoBex.SysConst.SysObjStatusConstants.enuNormal
                '设定状态为更新态
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuUpdate
            ' An edit does not move a Delete-status object back into a savable state.
            Case CalvoBex.SysConst.SysObjStatusConstants.enuDelete
                '删除态的对象
            Case Else
                '状态错误
        End Select
    End Sub
End Class
