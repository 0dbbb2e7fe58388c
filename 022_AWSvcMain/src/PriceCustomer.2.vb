' Holds one PriCustomer row in memory, tracks whether it is new, edited or unchanged, and turns it
' into related records. LoadFromDB fills the private fields through LoadDataFromDB. Each property
' setter moves an unchanged object to the edited state, and SaveToDB then chooses an INSERT or an
' UPDATE from that state. MakeFromPrice builds PriCustomerFee rows for this record from a matching
' sea price and a fee group. MakeToOrderBill and MakeToHBill copy the fields, container rows and
' fee rows into a new bill and store that bill's ID back on the row. All database work goes
' through G_objService, which SetService assigns only when its connection is open, and failures
' come back as False plus text appended to ErrorMessage.
Imports ADODB
''' <summary>
''' Apart from the status and error fields, each field maps to a PriCustomer column of the same
''' name. PriCustomerID is the key; every other column is read in LoadDataFromDB, written in both
''' GetInsertSQL and GetUpdateSQL, and reset in ClearData, so a new column has to be added in all
''' four places.
''' </summary>
Public Class PriceCustomer
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: NEW inserts, EDIT updates, UNCHANGE does nothing and any other value is
    ''' reported as an error. ClearData sets NEW, a successful load or save sets UNCHANGE, and
    ''' ChangeObjStatus moves UNCHANGE to EDIT.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The failure paths of LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this text
    ''' rather than replace it, so messages from several failed calls pile up; only IsInPrice resets
    ''' it to empty.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means the object has no stored row. ClearData sets it to -1, LoadFromDB sets it to the
    ''' loaded key, and an insert in SaveToDB sets it to the ID that the database returns.
    ''' </summary>
    Private lPriCustomerID As Integer
    ''' <summary>
    ''' 0 is the only type for which IsInPrice runs a sea-price query. ClearData defaults this field
    ''' to 1, so on a fresh object MakeFromPrice stops without creating any fees.
    ''' </summary>
    Private lPriCustomerType As Integer
    ''' <summary>
    ''' -1 when no order bill is linked. MakingOrderBill fills it from the new bill and, while
    ''' system value 41 is 0, refuses to run again once this is above 0.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' -1 when no HBill is linked. MakingHBill refuses to create a second one while this is above
    ''' 0, and it writes the new ID to the table with its own UPDATE.
    ''' </summary>
    Private lHBillID As Integer
    Private strPriceCustomerCode As String
    Private strCustomerNo As String
    Private strCarrierNo As String
    Private strLoadingPortNo As String
    Private strDeliveryPort As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private dtValidDate As Date
    Private strPriceContent As String
    Private strPriceNote As String
    Private strDepartmentNo As String
    Private strClassNo As String
    Private lQuantityCount As Integer
    ''' <summary>
    ''' WeightCount, VolumnCount and FeeWeightCount are the multipliers that MakeFromGetCount hands
    ''' to fee-group fees, chosen by each input fee's unit type.
    ''' </summary>
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private cFeeWeightCount As Decimal
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lWholePartType As Integer
    Private strPriSalesNo As String
    Private strPriOpNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strAddress As String
    Private strCustomerName As String
    Private lClassType As Integer
    Private strVoyage As String
    Private dtShippingDate As Date
    ''' <summary>
    ''' Defaults to 1 in ClearData, while the other decimal amounts default to 0. Here it is only
    ''' stored and reloaded; no calculation in this class uses it.
    ''' </summary>
    Private cProfitShareRate As Decimal
    Private strInvoHead As String
    ''' <summary>
    ''' Becomes the HBill customer's DebitCount in MakingHBill.
    ''' </summary>
    Private cPreFee As Decimal
    Private strVoyageNote As String
    ''' <summary>
    ''' Copied both to the HBill customer's FixFlag and to its shipper's AsignType.
    ''' </summary>
    Private lFixFlag As Integer
    Private strFixAgentNo As String
    Private strPackage As String
    ''' <summary>
    ''' Outside loading and saving, the local and destination stack numbers and addresses are used
    ''' only by MakingToBillTruck, which maps them onto the truck bill's company and address fields.
    ''' </summary>
    Private strLocalStackNo As String
    Private strLocalAddress As String
    Private strDestStackNo As String
    Private strDestAddress As String
    Private strCargoName As String
    Private lTransMode As Integer
    ''' <summary>
    ''' TruckBillID and SaleBaseID default to -1 like the other IDs and are only stored and reloaded
    ''' here.
    ''' </summary>
    Private lTruckBillID As Integer
    Private lSaleBaseID As Integer
    Private strCheckPersonNo As String
    Private dtCheckDate As Date
    Private strCheckNote As String
    Private lCheckFlag As Integer

    ''' <summary>
    ''' Called only from the constructor, so a new object starts from ClearData's defaults with
    ''' status NEW and ID -1.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' The base constructor runs first and the defaults are applied after it. Nothing here assigns
    ''' G_objService; that happens in SetService.
    ''' </summary>
    Public Sub New()

        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Keeps objSvc only when DB_IsConnect reports an open connection, and returns False otherwise,
    ''' leaving any earlier service in place. The make methods pass this same service on to each
    ''' helper object they create.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Unlike the data setters, this one stores the value without calling ChangeObjStatus. A caller
    ''' can therefore force NEW, so that the next SaveToDB inserts a copy, or force UNCHANGE, so
    ''' that the save is skipped. The helper objects in this class are driven the same way.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Returns the accumulated text. Read it only after a False result, because successful calls do
    ''' not clear it.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Read-only. The key changes only in LoadFromDB, in an insert within SaveToDB, and in
    ''' ClearData.
    ''' </summary>
    Public ReadOnly Property PriCustomerID() As Integer
        Get
            Return lPriCustomerID
        End Get
    End Property
    ''' <summary>
    ''' Every data setter follows this pattern: the field and the status change only when the new
    ''' value differs. Assigning the current value keeps an UNCHANGE object UNCHANGE, so SaveToDB
    ''' skips the write. An unchanged object that receives a new value moves to EDIT, and a NEW
    ''' object stays NEW.
    ''' </summary>
    Public Property PriCustomerType() As Integer
        Get
            Return lPriCustomerType
        End Get
        Set(ByVal Value As Integer)
            If lPriCustomerType <> Value Then
                lPriCustomerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakingOrderBill assigns the new bill ID through this setter rather than the field. A loaded
    ''' object therefore becomes EDIT, and the SaveToDB call that follows writes the link with a
    ''' full UPDATE.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' MakingHBill sets the field directly and issues its own UPDATE, so this setter plays no part
    ''' in that path.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Left empty on a new record, this code is filled by SetFlowNo at insert time. When system
    ''' value 40 is above 0, MakingOrderBill also reuses it as the order bill code.
    ''' </summary>
    Public Property PriceCustomerCode() As String
        Get
            Return strPriceCustomerCode
        End Get
        Set(ByVal Value As String)
            If strPriceCustomerCode <> Value Then
                strPriceCustomerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Besides marking the object changed, a new customer number makes SetCustomer copy contact,
    ''' phone, fax and class type from the MTObject row, overwriting any values set earlier. Set
    ''' CustomerNo before those four properties if they need values of their own.
    ''' </summary>
    Public Property CustomerNo() As String
        Get
            Return strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
                SetCustomer()
            End If
        End Set
    End Property
    Public Property CarrierNo() As String
        Get
            Return strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' LoadingPortNo and DeliveryPort drive the PriSea lookup in IsInPrice and are copied to the
    ''' port object of either bill.
    ''' </summary>
    Public Property LoadingPortNo() As String
        Get
            Return strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryPort() As String
        Get
            Return strDeliveryPort
        End Get
        Set(ByVal Value As String)
            If strDeliveryPort <> Value Then
                strDeliveryPort = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date setters compare with &lt;&gt;, so a different time on the same day still counts as a
    ''' change. ClearData resets all four date fields to 1900-01-01.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidDate() As Date
        Get
            Return dtValidDate
        End Get
        Set(ByVal Value As Date)
            If dtValidDate <> Value Then
                dtValidDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceContent() As String
        Get
            Return strPriceContent
        End Get
        Set(ByVal Value As String)
            If strPriceContent <> Value Then
                strPriceContent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceNote() As String
        Get
            Return strPriceNote
        End Get
        Set(ByVal Value As String)
            If strPriceNote <> Value Then
                strPriceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied to the order bill only. Fees made by MakeFromPrice take their department from
    ''' LG_GetParaStr(100) instead.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Passed unchanged to the quantity object of either bill. Unlike the three decimal counts,
    ''' MakeFromGetCount does not use it.
    ''' </summary>
    Public Property QuantityCount() As Integer
        Get
            Return lQuantityCount
        End Get
        Set(ByVal Value As Integer)
            If lQuantityCount <> Value Then
                lQuantityCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WeightCount() As Decimal
        Get
            Return cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cWeightCount <> Value Then
                cWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VolumnCount() As Decimal
        Get
            Return cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount <> Value Then
                cVolumnCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeWeightCount() As Decimal
        Get
            Return cFeeWeightCount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeWeightCount <> Value Then
                cFeeWeightCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' AirSeaType, ImExType and WholePartType are copied as they are into the bill that
    ''' MakeToOrderBill or MakeToHBill creates; nothing in this class restricts their values.
    ''' </summary>
    Public Property AirSeaType() As Integer
        Get
            Return lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ImExType() As Integer
        Get
            Return lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WholePartType() As Integer
        Get
            Return lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The order bill takes PriSalesNo and PriOpNo as its SalesNo and OPNo. In MakingHBill, PriOpNo
    ''' becomes the bill's MakingPersonNo and PriSalesNo its BLSalesNo.
    ''' </summary>
    Public Property PriSalesNo() As String
        Get
            Return strPriSalesNo
        End Get
        Set(ByVal Value As String)
            If strPriSalesNo <> Value Then
                strPriSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriOpNo() As String
        Get
            Return strPriOpNo
        End Get
        Set(ByVal Value As String)
            If strPriOpNo <> Value Then
                strPriOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Contactor() As String
        Get
            Return strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Fax() As String
        Get
            Return strFax
        End Get
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerName() As String
        Get
            Return strCustomerName
        End Get
        Set(ByVal Value As String)
            If strCustomerName <> Value Then
                strCustomerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SetCustomer also writes this field directly from MTObject, without going through this
    ''' setter.
    ''' </summary>
    Public Property ClassType() As Integer
        Get
            Return lClassType
        End Get
        Set(ByVal Value As Integer)
            If lClassType <> Value Then
                lClassType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ProfitShareRate() As Decimal
        Get
            Return cProfitShareRate
        End Get
        Set(ByVal Value As Decimal)
            If cProfitShareRate <> Value Then
                cProfitShareRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoHead() As String
        Get
            Return strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreFee() As Decimal
        Get
            Return cPreFee
        End Get
        Set(ByVal Value As Decimal)
            If cPreFee <> Value Then
                cPreFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyageNote() As String
        Get
            Return strVoyageNote
        End Get
        Set(ByVal Value As String)
            If strVoyageNote <> Value Then
                strVoyageNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixFlag() As Integer
        Get
            Return lFixFlag
        End Get
        Set(ByVal Value As Integer)
            If lFixFlag <> Value Then
                lFixFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixAgentNo() As String
        Get
            Return strFixAgentNo
        End Get
        Set(ByVal Value As String)
            If strFixAgentNo <> Value Then
                strFixAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocalStackNo() As String
        Get
            Return strLocalStackNo
        End Get
        Set(ByVal Value As String)
            If strLocalStackNo <> Value Then
                strLocalStackNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LocalAddress() As String
        Get
            Return strLocalAddress
        End Get
        Set(ByVal Value As String)
            If strLocalAddress <> Value Then
                strLocalAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestStackNo() As String
        Get
            Return strDestStackNo
        End Get
        Set(ByVal Value As String)
            If strDestStackNo <> Value Then
                strDestStackNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DestAddress() As String
        Get
            Return strDestAddress
        End Get
        Set(ByVal Value As String)
            If strDestAddress <> Value Then
                strDestAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoName() As String
        Get
            Return strCargoName
        End Get
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Copied to the order bill's TransModeType; the HBill path does not use it.
    ''' </summary>
    Public Property TransMode() As Integer
        Get
            Return lTransMode
        End Get
        Set(ByVal Value As Integer)
            If lTransMode <> Value Then
                lTransMode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            Return lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SaleBaseID() As Integer
        Get
            Return lSaleBaseID
        End Get
        Set(ByVal Value As Integer)
            If lSaleBaseID <> Value Then
                lSaleBaseID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckPersonNo, CheckDate, CheckNote and CheckFlag are only stored and reloaded; no method in
    ''' this class bases a decision on them.
    ''' </summary>
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckNote() As String
        Get
            Return strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loads the row for lKey, or for the current ID when lKey is omitted or negative. For example,
    ''' after ClearData the ID is -1, so LoadFromDB() returns False at once without touching the
    ''' error text. LoadFromDB(25) with an open connection and an existing row sets the ID to 25 and
    ''' the status to UNCHANGE. A missing row, a closed connection or a runtime error clears every
    ''' field through ClearData, leaving a NEW object with ID -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lPriCustomerID
        If lKey < 0 Then Return False
        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not store the key itself, so it is assigned here only after
                ' the row was found.
                lPriCustomerID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status is set last, after every field has been filled from the row, so the freshly
        ' loaded values count as saved.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE
        Exit Function
L1:
        ' Because failure clears the object, a failed reload also discards unsaved edits and
        ' leaves the object NEW.
        ClearData()
        ' ErrorToString adds the text of the pending runtime error, if any, after whatever message
        ' the earlier branches set.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Prepares the object so that the next SaveToDB inserts a new PriCustomer row. If lKey is the
    ''' current ID and the object is unchanged, the in-memory values are reused and only the status
    ''' changes to NEW. Otherwise the row is loaded and its OrderBillID and HBillID are reset to -1.
    ''' In both cases PriCustomerID keeps the old key until the insert replaces it. SetFlowNo leaves
    ''' a non-empty PriceCustomerCode alone, so the copy carries the same code.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lPriCustomerID
        If lKey < 0 Then Return False
        If lKey = lPriCustomerID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            Return True
        Else
            If LoadFromDB(lKey) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                lOrderBillID = -1
                lHBillID = -1
                Return True
            Else
                Return False
            End If
        End If
    End Function
    ''' <summary>
    ''' Chooses the statement from lObjStatus. NEW fills an empty code through SetFlowNo, inserts
    ''' the row and takes the returned ID. EDIT runs the UPDATE keyed on the current ID. UNCHANGE
    ''' returns True without any database access. Unlike LoadFromDB, failure here does not call
    ''' ClearData; the field values stay in memory and the error text grows, so the caller can
    ''' correct values and call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                    ' SetFlowNo has to run before GetInsertSQL, because the generated code is one
                    ' of the INSERT values.
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' The returned ID is stored before it is checked. A failed insert therefore
                    ' leaves lPriCustomerID at the non-positive value returned, while the status
                    ' stays NEW for a retry.
                    lPriCustomerID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriCustomerID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDIT
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE
                    Return True
                ' EMPTY, and any value not listed above, ends up here, because ChangeObjStatus
                ' never moves EMPTY to EDIT.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes the PriCustomer row for lKey, or for the current ID when lKey is omitted or
    ''' negative. A negative key returns False with a new message that replaces any earlier text.
    ''' After a successful delete, ClearData resets the whole object, even when lKey named a
    ''' different row from the loaded one. Only the PriCustomer row is removed; this method does not
    ''' touch fee or container rows keyed on the same ID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lPriCustomerID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        If G_objService.DB_IsConnect() Then
            strSQL = "Delete PriCustomer Where PriCustomerID= " & CStr(lKey)
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Reads the first row returned for lKey and copies each column into its field without going
    ''' through the setters, leaving the status for LoadFromDB to set. Numbers pass through
    ''' SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. The recordset is closed on the
    ''' empty, success and error paths. The error path first checks that the recordset exists and is
    ''' still open, because the failure may have come from the query itself.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rd As Recordset
        rd = G_objService.DB_ExecSelectSQL("Select * From PriCustomer Where PriCustomerID = " & CStr(lKey), False)
        ' An empty result is not an error here: the function returns False with no message added,
        ' and LoadFromDB then reports only the ErrorToString text.
        If rd.EOF Then
            LoadDataFromDB = False
            rd.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        ' Each column named here has to exist in PriCustomer. A missing one raises a runtime error
        ' that jumps to L0, after the fields read so far have already been overwritten.
        lPriCustomerType = G_objService.SB_MyVal(rd.Fields("PriCustomerType").Value)
        lOrderBillID = G_objService.SB_MyVal(rd.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rd.Fields("HBillID").Value)
        strPriceCustomerCode = G_objService.SB_MyTrim(rd.Fields("PriceCustomerCode").Value)
        strCustomerNo = G_objService.SB_MyTrim(rd.Fields("CustomerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rd.Fields("CarrierNo").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(rd.Fields("LoadingPortNo").Value)
        strDeliveryPort = G_objService.SB_MyTrim(rd.Fields("DeliveryPort").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rd.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rd.Fields("MakingDate").Value)
        dtValidDate = G_objService.DB_MyDate(rd.Fields("ValidDate").Value)
        strPriceContent = G_objService.SB_MyTrim(rd.Fields("PriceContent").Value)
        strPriceNote = G_objService.SB_MyTrim(rd.Fields("PriceNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rd.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(rd.Fields("ClassNo").Value)
        lQuantityCount = G_objService.SB_MyVal(rd.Fields("QuantityCount").Value)
        cWeightCount = G_objService.SB_MyVal(rd.Fields("WeightCount").Value)
        cVolumnCount = G_objService.SB_MyVal(rd.Fields("VolumnCount").Value)
        cFeeWeightCount = G_objService.SB_MyVal(rd.Fields("FeeWeightCount").Value)
        lAirSeaType = G_objService.SB_MyVal(rd.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rd.Fields("ImExType").Value)
        lWholePartType = G_objService.SB_MyVal(rd.Fields("WholePartType").Value)
        strPriSalesNo = G_objService.SB_MyTrim(rd.Fields("PriSalesNo").Value)
        strPriOpNo = G_objService.SB_MyTrim(rd.Fields("PriOpNo").Value)
        strContactor = G_objService.SB_MyTrim(rd.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(rd.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(rd.Fields("Fax").Value)
        strAddress = G_objService.SB_MyTrim(rd.Fields("Address").Value)
        strCustomerName = G_objService.SB_MyTrim(rd.Fields("CustomerName").Value)
        lClassType = G_objService.SB_MyVal(rd.Fields("ClassType").Value)
        strVoyage = G_objService.SB_MyTrim(rd.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rd.Fields("ShippingDate").Value)
        cProfitShareRate = G_objService.SB_MyVal(rd.Fields("ProfitShareRate").Value)
        strInvoHead = G_objService.SB_MyTrim(rd.Fields("InvoHead").Value)
        cPreFee = G_objService.SB_MyVal(rd.Fields("PreFee").Value)
        strVoyageNote = G_objService.SB_MyTrim(rd.Fields("VoyageNote").Value)
        lFixFlag = G_objService.SB_MyVal(rd.Fields("FixFlag").Value)
        strFixAgentNo = G_objService.SB_MyTrim(rd.Fields("FixAgentNo").Value)
        strPackage = G_objService.SB_MyTrim(rd.Fields("Package").Value)
        strLocalStackNo = G_objService.SB_MyTrim(rd.Fields("LocalStackNo").Value)
        strLocalAddress = G_objService.SB_MyTrim(rd.Fields("LocalAddress").Value)
        strDestStackNo = G_objService.SB_MyTrim(rd.Fields("DestStackNo").Value)
        strDestAddress = G_objService.SB_MyTrim(rd.Fields("DestAddress").Value)
        strCargoName = G_objService.SB_MyTrim(rd.Fields("CargoName").Value)
        lTransMode = G_objService.SB_MyVal(rd.Fields("TransMode").Value)
        lTruckBillID = G_objService.SB_MyVal(rd.Fields("TruckBillID").Value)
        lSaleBaseID = G_objService.SB_MyVal(rd.Fields("SaleBaseID").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rd.Fields("CheckPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(rd.Fields("CheckDate").Value)
        strCheckNote = G_objService.SB_MyTrim(rd.Fields("CheckNote").Value)
        lCheckFlag = G_objService.SB_MyVal(rd.Fields("CheckFlag").Value)
        rd.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        If Not rd Is Nothing AndAlso rd.State <> ObjectStateEnum.adStateClosed Then rd.Close()
        Return False
    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes every data field, changed or not, and targets the row by the
    ''' current PriCustomerID. Text passes through SB_FormatSQLString inside single quotes, numbers
    ''' go in unquoted through CStr, and dates are written as 'yyyy-MM-dd HH:mm:ss' text. For
    ''' example, the default MakingDate becomes MakingDate='1900-01-01 00:00:00'. The last SET item
    ''' has no trailing comma, so a column added after CheckFlag needs that comma moved.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update PriCustomer Set "
        strSQL = strSQL & "PriCustomerType=" & CStr(lPriCustomerType) & ","
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","
        strSQL = strSQL & "HBillID=" & CStr(lHBillID) & ","
        strSQL = strSQL & "PriceCustomerCode='" & G_objService.SB_FormatSQLString(strPriceCustomerCode) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DeliveryPort='" & G_objService.SB_FormatSQLString(strDeliveryPort) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidDate='" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PriceContent='" & G_objService.SB_FormatSQLString(strPriceContent) & "',"
        strSQL = strSQL & "PriceNote='" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "QuantityCount=" & CStr(lQuantityCount) & ","
        strSQL = strSQL & "WeightCount=" & CStr(cWeightCount) & ","
        strSQL = strSQL & "VolumnCount=" & CStr(cVolumnCount) & ","
        strSQL = strSQL & "FeeWeightCount=" & CStr(cFeeWeightCount) & ","
        strSQL = strSQL & "AirSeaType=" & CStr(lAirSeaType) & ","
        strSQL = strSQL & "ImExType=" & CStr(lImExType) & ","
        strSQL = strSQL & "WholePartType=" & CStr(lWholePartType) & ","
        strSQL = strSQL & "PriSalesNo='" & G_objService.SB_FormatSQLString(strPriSalesNo) & "',"
        strSQL = strSQL & "PriOpNo='" & G_objService.SB_FormatSQLString(strPriOpNo) & "',"
        strSQL = strSQL & "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "CustomerName='" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "ClassType=" & CStr(lClassType) & ","
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ProfitShareRate=" & CStr(cProfitShareRate) & ","
        strSQL = strSQL & "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "PreFee=" & CStr(cPreFee) & ","
        strSQL = strSQL & "VoyageNote='" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "FixFlag=" & CStr(lFixFlag) & ","
        strSQL = strSQL & "FixAgentNo='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "LocalStackNo='" & G_objService.SB_FormatSQLString(strLocalStackNo) & "',"
        strSQL = strSQL & "LocalAddress='" & G_objService.SB_FormatSQLString(strLocalAddress) & "',"
        strSQL = strSQL & "DestStackNo='" & G_objService.SB_FormatSQLString(strDestStackNo) & "',"
        strSQL = strSQL & "DestAddress='" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "CargoName='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "TransMode=" & CStr(lTransMode) & ","
        strSQL = strSQL & "TruckBillID=" & CStr(lTruckBillID) & ","
        strSQL = strSQL & "SaleBaseID=" & CStr(lSaleBaseID) & ","
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckNote='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "CheckFlag=" & CStr(lCheckFlag) & ""
        strSQL = strSQL & " Where PriCustomerID=" & CStr(lPriCustomerID)
        GetUpdateSQL = strSQL
    End Function
    ''' <summary>
    ''' Builds the INSERT with a column list and a value list that must stay in the same order.
    ''' PriCustomerID is left out of both lists; SaveToDB gets the new ID back from DB_GetInsertID.
    ''' Values are formatted as in GetUpdateSQL, so a field added to one statement needs the same
    ''' column and format in the other. For example, a new object saved with defaults writes
    ''' PriCustomerType 1, OrderBillID -1, ProfitShareRate 1 and each date as '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into PriCustomer ("
        strSQL = strSQL & "PriCustomerType,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "PriceCustomerCode,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "LoadingPortNo,"
        strSQL = strSQL & "DeliveryPort,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ValidDate,"
        strSQL = strSQL & "PriceContent,"
        strSQL = strSQL & "PriceNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "QuantityCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "FeeWeightCount,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "PriSalesNo,"
        strSQL = strSQL & "PriOpNo,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "CustomerName,"
        strSQL = strSQL & "ClassType,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ProfitShareRate,"
        strSQL = strSQL & "InvoHead,"
        strSQL = strSQL & "PreFee,"
        strSQL = strSQL & "VoyageNote,"
        strSQL = strSQL & "FixFlag,"
        strSQL = strSQL & "FixAgentNo,"
        strSQL = strSQL & "Package,"
        strSQL = strSQL & "LocalStackNo,"
        strSQL = strSQL & "LocalAddress,"
        strSQL = strSQL & "DestStackNo,"
        strSQL = strSQL & "DestAddress,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "TransMode,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "SaleBaseID,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckNote,"
        strSQL = strSQL & "CheckFlag"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lPriCustomerType) & ","
        strSQL = strSQL & CStr(lOrderBillID) & ","
        strSQL = strSQL & CStr(lHBillID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPort) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceContent) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "" & CStr(lQuantityCount) & ","
        strSQL = strSQL & "" & CStr(cWeightCount) & ","
        strSQL = strSQL & "" & CStr(cVolumnCount) & ","
        strSQL = strSQL & "" & CStr(cFeeWeightCount) & ","
        strSQL = strSQL & "" & CStr(lAirSeaType) & ","
        strSQL = strSQL & "" & CStr(lImExType) & ","
        strSQL = strSQL & "" & CStr(lWholePartType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerName) & "',"
        strSQL = strSQL & "" & CStr(lClassType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & CStr(cProfitShareRate) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "" & CStr(cPreFee) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
        strSQL = strSQL & "" & CStr(lFixFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocalStackNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocalAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestStackNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDestAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "" & CStr(lTransMode) & ","
        strSQL = strSQL & "" & CStr(lTruckBillID) & ","
        strSQL = strSQL & "" & CStr(lSaleBaseID) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "" & CStr(lCheckFlag) & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Resets every field to the state of an unsaved record: status NEW, all IDs -1,
    ''' PriCustomerType 1, ProfitShareRate 1, other numbers 0, text empty and dates 1900-01-01. It
    ''' is public, and LoadFromDB and Delete call it too, so a failed load or a successful delete
    ''' leaves the object in this same state. The error text is not reset here.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        lPriCustomerID = -1
        lPriCustomerType = 1
        lOrderBillID = -1
        lHBillID = -1
        strPriceCustomerCode = ""
        strCustomerNo = ""
        strCarrierNo = ""
        strLoadingPortNo = ""
        strDeliveryPort = ""
        strMakingPersonNo = ""
        ' 1900-01-01 serves as the placeholder for all four date fields, and the SQL builders
        ' write it out as an ordinary date rather than as a null.
        dtMakingDate = CDate("1900-01-01")
        dtValidDate = CDate("1900-01-01")
        strPriceContent = ""
        strPriceNote = ""
        strDepartmentNo = ""
        strClassNo = ""
        lQuantityCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        cFeeWeightCount = 0
        lAirSeaType = 0
        lImExType = 0
        lWholePartType = 0
        strPriSalesNo = ""
        strPriOpNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCustomerName = ""
        lClassType = 0
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        cProfitShareRate = 1
        strInvoHead = ""
        cPreFee = 0
        strVoyageNote = ""
        lFixFlag = 0
        strFixAgentNo = ""
        strPackage = ""
        strLocalStackNo = ""
        strLocalAddress = ""
        strDestStackNo = ""
        strDestAddress = ""
        strCargoName = ""
        lTransMode = 0
        lTruckBillID = -1
        lSaleBaseID = -1
        strCheckPersonNo = ""
        dtCheckDate = CDate("1900-01-01")
        strCheckNote = ""
        lCheckFlag = 0
    End Sub
    ''' <summary>
    ''' Reached only through the constructor; it adds nothing beyond ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Each data setter calls this after a real change. Only UNCHANGE moves, to EDIT. NEW stays NEW
    ''' so an unsaved object is still inserted, EDIT stays EDIT, and EMPTY stays EMPTY, which
    ''' SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EDIT
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_EMPTY
        End Select
    End Sub
    ''' <summary>
    ''' Both public entry points pass no key, so the bill is built from the current PriCustomerID.
    ''' </summary>
    Public Function MakeToOrderBill() As Boolean
        MakeToOrderBill = MakingOrderBill()
    End Function
    Public Function MakeToHBill() As Boolean
        MakeToHBill = MakingHBill()
    End Function
    ''' <summary>
    ''' Creates an SvcCBPartBill from this record and links it back. The in-memory values are used
    ''' only when lKey is the current ID and the object is UNCHANGE. With unsaved edits the row is
    ''' reloaded, so those edits are dropped rather than copied, and a failed reload ends with False
    ''' after ClearData. A record whose HBillID is above 0 is refused. Once the bill is saved, its
    ''' ID goes straight to PriCustomer, the object stays UNCHANGE, and container and fee rows are
    ''' copied with bOBL False.
    ''' </summary>
    Private Function MakingHBill(Optional ByVal lKey As Integer = -1) As Boolean
        Dim objHBill As New SvcCBPartBill
        If lKey < 0 Then lKey = lPriCustomerID
        ' Exit Function here returns the default False, as does the later exit when no data could
        ' be loaded.
        If lKey < 0 Then Exit Function
        objHBill.SetService(G_objService)

        Dim bLoadData As Boolean
        bLoadData = False
        If lKey = lPriCustomerID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE Then
            bLoadData = True
        Else
            If LoadFromDB(lKey) Then
                bLoadData = True
            End If
        End If
        If Not bLoadData Then Exit Function

        If lHBillID > 0 Then Return False
        MakingHBill = False
        objHBill.Obj_Vslvoyage.AirSeaType = lAirSeaType
        objHBill.Obj_Vslvoyage.ImExType = lImExType
        objHBill.Obj_Vslvoyage.WholePartType = lWholePartType
        objHBill.Obj_Vslvoyage.CarrierNo = strCarrierNo
        objHBill.Obj_Vslvoyage.ShippingDate = dtShippingDate
        objHBill.Obj_Vslvoyage.Voyage = strVoyage
        objHBill.Obj_HBill.MakingPersonNo = strPriOpNo
        ' The bill's making date is today rather than the stored MakingDate, and its maker is
        ' taken from PriOpNo.
        objHBill.Obj_HBill.MakingDate = Today
        objHBill.Obj_HBill.BLSalesNo = strPriSalesNo
        ' HBillNote and HBLNote take at most the first 255 characters of the note and the content;
        ' longer text is cut, not rejected.
        objHBill.Obj_HBill.HBillNote = Left(strPriceNote, 255)
        objHBill.Obj_HBill.HBLNote = Left(strPriceContent, 255)
        objHBill.Obj_Customer.CustomerNo = strCustomerNo
        objHBill.Obj_Customer.Contactor = strContactor
        objHBill.Obj_Customer.Tel = strTel
        objHBill.Obj_Customer.Fax = strFax
        objHBill.Obj_Customer.Address = strAddress
        objHBill.Obj_Customer.ClassType = lClassType
        objHBill.Obj_Customer.DebitCount = cPreFee
        objHBill.Obj_Customer.InvoHead = strInvoHead
        objHBill.Obj_Customer.FixAgentNo = strFixAgentNo
        objHBill.Obj_Customer.FixFlag = lFixFlag
        objHBill.Obj_HBill.ClassNo = strClassNo
        objHBill.Obj_Shipper.AsignType = lFixFlag
        objHBill.Obj_Port.LoadingPortNo = strLoadingPortNo
        objHBill.Obj_Port.DeliveryPortNo = strDeliveryPort
        objHBill.Obj_Quantity.QuantityCount = lQuantityCount
        objHBill.Obj_Quantity.WeightCount = cWeightCount
        objHBill.Obj_Quantity.VolumnCount = cVolumnCount
        objHBill.Obj_Quantity.FeeWeightCount = cFeeWeightCount
        objHBill.Obj_Quantity.Package = strPackage
        ' If the bill's SaveToDB fails, nothing on this record changes and the function returns
        ' False; the bill object's own error text is not copied into ErrorMessage.
        If objHBill.SaveToDB Then
            lHBillID = objHBill.Obj_HBill.HBillID
            Dim strSQL As String
            strSQL = "Update PriCustomer Set HBillID=" & CStr(lHBillID) & " Where PriCustomerID=" & CStr(lPriCustomerID)
            ' Writing HBillID with a dedicated UPDATE instead of SaveToDB touches only that column
            ' and leaves lObjStatus as it was.
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            ' Containers and fees are copied only after the bill has an ID, because both helpers
            ' attach their new rows to lHBillID, passed in as lKey.
            MakingToBillCon(False, lHBillID)
            MakingToBillFee(False, lHBillID)
            MakingHBill = True
        End If
    End Function
    ''' <summary>
    ''' Creates an SvcCBWholeBill from this record. It loads the record the same way as MakingHBill:
    ''' the current, unchanged values are reused, and anything else is reloaded. System values steer
    ''' it: 41 equal to 0 forbids a second bill while OrderBillID is above 0; 40 above 0 reuses
    ''' PriceCustomerCode as the bill code; 42 above 0 stores the price record key as
    ''' OrderOperateID; 43 above 0 also creates a truck bill. Val turns an empty or non-numeric
    ''' setting into 0.
    ''' </summary>
    Private Function MakingOrderBill(Optional ByVal lKey As Integer = -1) As Boolean
        Dim objOrderBill As New SvcCBWholeBill
        If lKey < 0 Then lKey = lPriCustomerID
        If lKey < 0 Then Exit Function

        Dim bLoadData As Boolean
        bLoadData = False
        If lKey = lPriCustomerID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_UNCHANGE Then
            bLoadData = True
        Else
            If LoadFromDB(lKey) Then
                bLoadData = True
            End If
        End If
        If Not bLoadData Then Exit Function

        ' For example, with setting 41 at '0' and OrderBillID 17, the function returns False here.
        ' With 41 at '1', a further order bill is made and OrderBillID is replaced by the new ID.
        If Val(G_objService.DB_GetSystemValue(41)) = 0 Then
            If lOrderBillID > 0 Then Return False
        End If

        MakingOrderBill = False
        objOrderBill.SetService(G_objService)
        If Val(G_objService.DB_GetSystemValue(40)) > 0 Then
            objOrderBill.Obj_OrderBill.OrderBillCode = strPriceCustomerCode
        End If
        objOrderBill.Obj_OrderBill.AirSeaType = lAirSeaType
        objOrderBill.Obj_OrderBill.ImExType = lImExType
        objOrderBill.Obj_OrderBill.WholePartType = lWholePartType
        objOrderBill.Obj_OrderBill.SalesNo = strPriSalesNo
        objOrderBill.Obj_OrderBill.OPNo = strPriOpNo
        ' The order bill's maker comes from LG_GetParaStr(101), not from this record's
        ' MakingPersonNo.
        objOrderBill.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOrderBill.Obj_OrderBill.DepartmentNo = strDepartmentNo
        objOrderBill.Obj_OrderBill.TransModeType = lTransMode
        objOrderBill.Obj_OrderBill.CarrierNo = strCarrierNo
        objOrderBill.Obj_OrderBill.MakingDate = Today
        objOrderBill.Obj_OrderBill.MakingPersonNo = G_objService.LG_GetParaStr(101)
        If Val(G_objService.DB_GetSystemValue(42)) > 0 Then
            objOrderBill.Obj_OrderBill.OrderOperateID = lKey
        End If
        objOrderBill.Obj_Customer.CustomerNo = strCustomerNo
        objOrderBill.Obj_Customer.Contactor = strContactor
        objOrderBill.Obj_Customer.Tel = strTel
        objOrderBill.Obj_Customer.Fax = strFax
        objOrderBill.Obj_Customer.Address = strAddress
        objOrderBill.Obj_Port.LoadingPortNo = strLoadingPortNo
        objOrderBill.Obj_Port.DeliveryPortNo = strDeliveryPort
        objOrderBill.Obj_Quantity.QuantityCount = lQuantityCount
        objOrderBill.Obj_Quantity.WeightCount = cWeightCount
        objOrderBill.Obj_Quantity.VolumnCount = cVolumnCount
        objOrderBill.Obj_Quantity.FeeWeightCount = cFeeWeightCount
        objOrderBill.Obj_CargoName.CargoName = strCargoName
        If objOrderBill.SaveToDB Then
            ' Assigning through the property marks the loaded object EDIT, so the SaveToDB call
            ' right after it sends a full UPDATE that stores the new OrderBillID along with every
            ' other field.
            OrderBillID = objOrderBill.Obj_OrderBill.OrderBillID
            SaveToDB()
            ' With bOBL True the helpers attach containers and fees to the order bill. The fee
            ' copies also carry the current lHBillID, which is -1 unless the record already has an
            ' HBill.
            MakingToBillCon(True, lOrderBillID)
            MakingToBillFee(True, lOrderBillID)
            If Val(G_objService.DB_GetSystemValue(43)) > 0 Then
                MakingToBillTruck(True, lOrderBillID)
            End If
            MakingOrderBill = True
        End If
    End Function
    ''' <summary>
    ''' Copies each PriCustomerFee row of this record into a new SvcOrderFee row attached to bill
    ''' lKey. The IDs are first gathered into a comma-separated list and the recordset is closed;
    ''' then each fee is loaded by ID and copied field by field. A single SvcOrderFee object is
    ''' reused, and its status is reset to NEW before each save. For example, fee rows 7 and 9 give
    ''' the list '7,9', and two order fees are saved.
    ''' </summary>
    Private Sub MakingToBillFee(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim objPriceFee As PriceCustomerFee
        Dim objServFee As SvcOrderFee
        Dim strIDs As String
        Dim rd As Recordset
        strIDs = ""
        rd = G_objService.DB_ExecSelectSQL("Select PriCustomerFeeID From PriCustomerFee Where PriCustomerID=" & CStr(lPriCustomerID), False)
        Do While Not rd.EOF
            strIDs = strIDs & rd.Fields("PriCustomerFeeID").Value & ","
            rd.MoveNext()
        Loop
        rd.Close()
        ' Drops the trailing comma, so '7,9,' becomes '7,9' and the separator-based count matches
        ' the number of IDs.
        If Len(strIDs) > 0 Then strIDs = Left(strIDs, Len(strIDs) - 1)
        objPriceFee = New PriceCustomerFee
        objServFee = New SvcOrderFee
        objPriceFee.SetService(G_objService)
        objServFee.SetService(G_objService)

        Dim i As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")

            ' A fee row that fails to load is skipped without a message, and the remaining rows
            ' are still copied.
            If objPriceFee.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then
                objServFee.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                objServFee.AccountID = -1
                ' With bOBL True the fee belongs to order bill lKey and also records the current
                ' lHBillID. With False it belongs to HBill lKey and its OrderBillID is -1.
                If bOBL Then
                    objServFee.HBillID = lHBillID
                    objServFee.OrderBillID = lKey
                Else
                    objServFee.HBillID = lKey
                    objServFee.OrderBillID = -1
                End If
                objServFee.FeeObjectNo = objPriceFee.FeeObjectNo
                objServFee.FeeTypeNo = objPriceFee.FeeTypeNo
                objServFee.Unit = objPriceFee.Unit
                objServFee.UnitPrice = objPriceFee.UnitPrice
                objServFee.FeeAmount = objPriceFee.FeeAmount
                objServFee.CreditDebitType = objPriceFee.CreditDebitType
                objServFee.CurrencyType = objPriceFee.CurrencyType
                objServFee.AccountType = objPriceFee.AccountType
                objServFee.FeeNote = objPriceFee.FeeNote
                objServFee.FeePayType = objPriceFee.FeePayType
                objServFee.PrintAmount = objPriceFee.PrintAmount
                objServFee.MakingDate = objPriceFee.MakingDate
                objServFee.MakingPersonNo = objPriceFee.MakingPersonNo
                objServFee.ClassNo = objPriceFee.ClassNo
                objServFee.DepartmentNo = objPriceFee.DepartmentNo
                ' AccountID is set to -1 and DistributeType to 0 on each copy, whatever the source
                ' fee held.
                objServFee.DistributeType = 0
                objServFee.SaveToDB()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Saves one SvcTruckBill for order bill lKey. It maps LocalStackNo to GetCompanyNo,
    ''' LocalAddress to LoadingAddress, DestAddress to SendingAddress and DestStackNo to
    ''' RetCompanyNo. MakingOrderBill calls it only when system value 43 is above 0.
    ''' </summary>
    Private Sub MakingToBillTruck(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim objTruckBill As SvcTruckBill
        objTruckBill = New SvcTruckBill
        objTruckBill.SetService(G_objService)
        objTruckBill.OrderBillID = lKey
        objTruckBill.GetCompanyNo = strLocalStackNo
        objTruckBill.LoadingAddress = strLocalAddress
        objTruckBill.SendingAddress = strDestAddress
        objTruckBill.RetCompanyNo = strDestStackNo
        objTruckBill.SaveToDB(0, lKey)
    End Sub
    ''' <summary>
    ''' Copies each PriCustomerCon row of this record, its container type and count, into a new
    ''' SvcOrderContainer row, gathering the IDs first as MakingToBillFee does. With bOBL True each
    ''' row gets the current lOrderBillID, which MakingOrderBill has just set to the same value as
    ''' lKey. With False each row gets HBillID lKey. The other bill ID on the reused container
    ''' object is not assigned here.
    ''' </summary>
    Private Sub MakingToBillCon(ByVal bOBL As Boolean, ByVal lKey As Integer)
        Dim objPriceCon As PriceCustomerCon
        Dim objServCon As SvcOrderContainer
        Dim strIDs As String
        Dim rd As Recordset
        strIDs = ""
        rd = G_objService.DB_ExecSelectSQL("Select PriCustomerConID From PriCustomerCon Where PriCustomerID=" & CStr(lPriCustomerID), False)
        Do While Not rd.EOF
            strIDs = strIDs & rd.Fields("PriCustomerConID").Value & ","
            rd.MoveNext()
        Loop
        rd.Close()
        If Len(strIDs) > 0 Then strIDs = Left(strIDs, Len(strIDs) - 1)
        objPriceCon = New PriceCustomerCon
        objServCon = New SvcOrderContainer
        objPriceCon.SetService(G_objService)
        objServCon.SetService(G_objService)

        Dim i As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")

            ' A container row that fails to load is skipped, and the rest are still copied.
            If objPriceCon.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then
                objServCon.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                objServCon.ContainerCount = objPriceCon.ContainerCount
                objServCon.ContainerTypeNo = objPriceCon.ContainerTypeNo

                If bOBL Then
                    objServCon.OrderBillID = lOrderBillID
                Else
                    objServCon.HBillID = lKey
                End If
                objServCon.SaveToDB()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Fills this record's fee list from the price tables. IsInPrice returns the matching PriSea
    ''' index and, through its ByRef argument, the fee group code. A negative index stops the method
    ''' with False, with any reason left in ErrorMessage. Otherwise sea freight fees are added for
    ''' each container type, then the fee group's input fees, and the method returns True whatever
    ''' those two steps did. Nothing here removes existing fee rows, so a second call adds the fees
    ''' again.
    ''' </summary>
    Public Function MakeFromPrice() As Boolean
        Dim lPriSeaIndex As Integer
        Dim strFeeGroupNo As String
        strFeeGroupNo = ""
        MakeFromPrice = False
        lPriSeaIndex = IsInPrice(strFeeGroupNo)
        If lPriSeaIndex < 0 Then Exit Function
        '生成海运费
        MakeFromSeaFreightFee(lPriSeaIndex)
        '生成其他费用
        MakeFromOtherFee(strFeeGroupNo)
        MakeFromPrice = True
    End Function
    ''' <summary>
    ''' Matches the container types requested on this record against the container prices of PriSea
    ''' row lPriSeaIndex. Both sides are flattened into parallel comma lists: requested types and
    ''' counts, and priced types with their freight and KB amounts. Each requested type uses the
    ''' first priced entry of the same type; unmatched types add nothing. For example, requested
    ''' 'T1,T2' with counts '2,1', priced 'T2,T1' with freight '1500,900' and KB '0,50', adds 900 x
    ''' 2 freight plus 50 x 2 KB for T1, and 1500 freight for T2.
    ''' </summary>
    Private Function MakeFromSeaFreightFee(ByVal lPriSeaIndex As Integer) As Boolean
        Dim rd As New ADODB.Recordset
        Dim rd1 As Recordset
        Dim strCBTypes As String
        Dim strCBCounts As String
        Dim strCBTypes1 As String
        Dim strCBFTs As String
        Dim strCBKBs As String
        strCBTypes = ""
        strCBCounts = ""
        strCBTypes1 = ""
        strCBFTs = ""
        strCBKBs = ""

        ' Types and counts are appended in the same loop, so item i of strCBCounts is the count
        ' for item i of strCBTypes.
        rd1 = G_objService.DB_ExecSelectSQL("Select * From PriCustomerCon Where PriCustomerID=" & CStr(lPriCustomerID), False)
        Do While Not rd1.EOF
            strCBTypes = strCBTypes & G_objService.SB_MyTrim(rd1.Fields("ContainerTypeNo").Value) & ","
            strCBCounts = strCBCounts & G_objService.SB_MyVal(rd1.Fields("ContainerCount").Value) & ","
            rd1.MoveNext()
        Loop
        If strCBTypes <> "" Then strCBTypes = Left(strCBTypes, Len(strCBTypes) - 1)
        If strCBCounts <> "" Then strCBCounts = Left(strCBCounts, Len(strCBCounts) - 1)
        rd1.Close()
        ' Unlike the other queries in this class, this one fills the Recordset created above
        ' through DB_GetRecordSet with a static, read-only cursor.
        G_objService.DB_GetRecordSet(rd, "Select * From PriSeaContainer Where PriceSeaIndex=" & CStr(lPriSeaIndex), ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)
        Do While Not rd.EOF
            strCBTypes1 = strCBTypes1 & G_objService.SB_MyTrim(rd.Fields("ContainerTypeNo").Value) & ","
            strCBFTs = strCBFTs & G_objService.SB_MyVal(rd.Fields("FrtFeeAmount").Value) & ","
            strCBKBs = strCBKBs & G_objService.SB_MyVal(rd.Fields("KBFeeAmount").Value) & ","
            rd.MoveNext()
        Loop
        If strCBTypes1 <> "" Then strCBTypes1 = Left(strCBTypes1, Len(strCBTypes1) - 1)
        If strCBFTs <> "" Then strCBFTs = Left(strCBFTs, Len(strCBFTs) - 1)
        If strCBKBs <> "" Then strCBKBs = Left(strCBKBs, Len(strCBKBs) - 1)
        rd.Close()
        Dim i, j As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strCBTypes, ",")
            MakeFromSeaFreightFee = False
            For j = 1 To G_objService.SB_SeperateGetCount(strCBTypes1, ",")
                ' Types are compared as the trimmed text read from both tables.
                If G_objService.SB_SeperateGetItem(strCBTypes, i, ",") = _
                G_objService.SB_SeperateGetItem(strCBTypes1, j, ",") Then
                    MakeFromAddOneFee(Val(G_objService.SB_SeperateGetItem(strCBFTs, j, ",")), _
                                      Val(G_objService.SB_SeperateGetItem(strCBKBs, j, ",")), _
                                      Val(G_objService.SB_SeperateGetItem(strCBCounts, i, ",")), _
                                      G_objService.SB_SeperateGetItem(strCBTypes, i, ","))
                    ' Exit For stops at the first priced match, so when a type appears twice in
                    ' the price table only its first amounts are used.
                    Exit For
                End If
            Next
        Next
    End Function
    Private Sub MakeFromAirFreightFee()

    End Sub
    ''' <summary>
    ''' Saves one freight fee and, when the KB price is above 0, a second fee; both are
    ''' PriCustomerFee rows on this record charged to strCustomerNo. The freight fee uses the fee
    ''' type from system value 6005 with CreditDebitType 1. The KB fee uses system value 6006 with
    ''' CreditDebitType 0. FeeAmount and PrintAmount are UnitPrice times Unit, for example 900 x 2 =
    ''' 1800. The object is reused, so the second fee resets the status to NEW and reassigns every
    ''' field.
    ''' </summary>
    Private Sub MakeFromAddOneFee(ByVal cUnitPriceFT As Decimal, ByVal cUnitPriceKB As Decimal, _
                                  ByVal cUnit As Decimal, ByVal strContainerTypeNo As String)
        Dim objNew As PriceCustomerFee
        objNew = New PriceCustomerFee
        objNew.SetService(G_objService)
        objNew.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        objNew.PriCustomerID = lPriCustomerID
        objNew.FeeObjectNo = strCustomerNo
        objNew.FeeTypeNo = G_objService.DB_GetSystemValue(6005)
        objNew.Unit = cUnit
        objNew.UnitPrice = cUnitPriceFT
        objNew.FeeAmount = objNew.UnitPrice * objNew.Unit
        objNew.CreditDebitType = 1
        objNew.CurrencyType = 1
        objNew.AccountType = 0
        ' The note is the maintained text for the container type followed by ' X ' and the count,
        ' so a count of 2 ends the note with ' X 2'.
        objNew.FeeNote = G_objService.MT_GetFieldContent(CalvoBex.SysConst.MaintainTypeConstants.MT_TYPE_CONTAINER_TYPE, strContainerTypeNo) & _
                         " X " & objNew.Unit
        objNew.FeePayType = 0
        objNew.PrintAmount = objNew.FeeAmount
        objNew.MakingDate = Today
        ' The making and latest person come from LG_GetParaStr(101) and the department from
        ' LG_GetParaStr(100), not from this record.
        objNew.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objNew.LatestDate = Today
        objNew.LatestPersonNo = G_objService.LG_GetParaStr(101)
        objNew.DepartmentNo = G_objService.LG_GetParaStr(100)
        objNew.SaveToDB()

        If cUnitPriceKB > 0 Then
            objNew.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
            objNew.PriCustomerID = lPriCustomerID
            objNew.FeeObjectNo = strCustomerNo
            objNew.FeeTypeNo = G_objService.DB_GetSystemValue(6006)
            objNew.Unit = cUnit
            objNew.UnitPrice = cUnitPriceKB
            objNew.FeeAmount = objNew.UnitPrice * objNew.Unit
            objNew.CreditDebitType = 0
            objNew.CurrencyType = 1
            objNew.AccountType = 0
            objNew.FeeNote = ""
            objNew.FeePayType = 0
            objNew.PrintAmount = objNew.FeeAmount
            objNew.MakingDate = Today
            objNew.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objNew.LatestDate = Today
            objNew.LatestPersonNo = G_objService.LG_GetParaStr(101)
            objNew.DepartmentNo = G_objService.LG_GetParaStr(100)
            objNew.SaveToDB()
        End If
    End Sub
    ''' <summary>
    ''' Copies each TsInputFee row of fee group strFeeGroupNo into a new PriCustomerFee row on this
    ''' record. An empty list ends the method before any helper object is created. Each fee keeps
    ''' its type, price, credit/debit, currency, account, pay type and note. Its Unit comes from
    ''' MakeFromGetCount, and its FeeAmount is UnitPrice times Unit. For example, unit type 0 with
    ''' WeightCount 350.5 and unit price 2 gives 701.
    ''' </summary>
    Private Sub MakeFromOtherFee(ByVal strFeeGroupNo As String)
        Dim strIDs As String
        Dim rd As Recordset
        strIDs = ""
        rd = G_objService.DB_ExecSelectSQL("Select InputFeeID From TsInputFee Where FeeGroupNo='" & _
                                            G_objService.SB_FormatSQLString(strFeeGroupNo) & "'", False)
        Do While Not rd.EOF
            strIDs = strIDs & rd.Fields("InputFeeID").Value & ","
            rd.MoveNext()
        Loop
        rd.Close()
        ' The Else branch exits when no rows were found, so the loop below never runs on an empty
        ' list.
        If Len(strIDs) > 0 Then strIDs = Left(strIDs, Len(strIDs) - 1) Else Exit Sub
        Dim objIn As TsInputFee
        Dim objNew As PriceCustomerFee
        objIn = New TsInputFee
        objNew = New PriceCustomerFee
        objIn.SetService(G_objService)
        objNew.SetService(G_objService)

        Dim i As Integer
        For i = 1 To G_objService.SB_SeperateGetCount(strIDs, ",")
            ' Input fees that fail to load are skipped. The reused PriceCustomerFee object is set
            ' back to NEW before each save.
            If objIn.LoadFromDB(Val(G_objService.SB_SeperateGetItem(strIDs, i, ","))) Then
                objNew.ObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                objNew.PriCustomerID = lPriCustomerID
                objNew.FeeObjectNo = strCustomerNo
                objNew.FeeTypeNo = objIn.FeeTypeNo
                objNew.Unit = MakeFromGetCount(objIn.UnitType)
                objNew.UnitPrice = objIn.UnitPrice
                objNew.FeeAmount = objNew.UnitPrice * objNew.Unit
                objNew.CreditDebitType = objIn.CreditDebitType
                objNew.CurrencyType = objIn.CurrencyType
                objNew.AccountType = objIn.AccountType
                objNew.FeeNote = objIn.Note
                objNew.FeePayType = objIn.FeePayType
                objNew.PrintAmount = objNew.FeeAmount
                objNew.MakingDate = Today
                objNew.MakingPersonNo = G_objService.LG_GetParaStr(101)
                objNew.LatestDate = Today
                objNew.LatestPersonNo = G_objService.LG_GetParaStr(101)
                objNew.DepartmentNo = G_objService.LG_GetParaStr(100)
                objNew.SaveToDB()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Maps an input fee's unit type to a multiplier taken from this record. 0 gives WeightCount, 1
    ''' gives VolumnCount, 2 and 3 give a fixed 1, and 4 gives FeeWeightCount. Any other value gives
    ''' 0, which makes that fee's amount 0. For example, type 3 with unit price 80 yields a fee of
    ''' 80 whatever the cargo counts are.
    ''' </summary>
    Private Function MakeFromGetCount(ByVal lUnitType As Integer) As Decimal
        MakeFromGetCount = 0
        Select Case lUnitType
            Case 0
                MakeFromGetCount = cWeightCount
            Case 1
                MakeFromGetCount = cVolumnCount
            Case 2
                MakeFromGetCount = 1
            Case 3
                MakeFromGetCount = 1
            Case 4
                MakeFromGetCount = cFeeWeightCount
        End Select
    End Function
    ''' <summary>
    ''' Returns the PriceSeaIndex that applies to this record, or -1 when none does. The fee group
    ''' code comes back through strFeeGroupCode, which is cleared first. The company number from
    ''' system value 10005 has to be set; otherwise a message is stored and -1 returned. Only
    ''' PriCustomerType 0 runs a query. Types 1 and 2, and any other value, return -1 with an empty
    ''' message, because strErrorMsg is cleared at the start.
    ''' </summary>
    Private Function IsInPrice(ByRef strFeeGroupCode As String) As Integer
        Dim strSQL As String
        Dim rd As ADODB.Recordset
        Dim strCompanyNo As String
        strCompanyNo = G_objService.DB_GetSystemValue(10005)
        strErrorMsg = ""
        IsInPrice = -1
        strFeeGroupCode = ""
        If strCompanyNo <> "" Then
            Select Case lPriCustomerType
                Case 1
                    strSQL = ""
                Case 0
                    ' The query joins PriSea to PriSeaPort on PriceSeaIndex and requires this
                    ' record's loading and delivery ports with the company's own number as
                    ' CarrierNo; this record's CarrierNo plays no part. When several rows match,
                    ' the first one returned is used.
                    strSQL = "Select PriSea.PriceSeaIndex,FeeGroupCode From PriSea,PriSeaPort Where " & _
                            "PriSea.PriceSeaIndex=PriSeaPort.PriceSeaIndex And " & _
                            "(LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "') And " & _
                            "(DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPort) & "') And CarrierNo='" & _
                            G_objService.SB_FormatSQLString(strCompanyNo) & "'"
                    rd = G_objService.DB_ExecSelectSQL(strSQL, False)
                    If Not rd.EOF Then
                        IsInPrice = rd.Fields("PriceSeaIndex").Value
                        strFeeGroupCode = G_objService.SB_MyTrim(rd.Fields("FeeGroupCode").Value)
                    Else
                        strErrorMsg = "未找到本公司海运此港口的对外报价!"
                    End If
                Case 2
            End Select
        Else
            strErrorMsg = "请在系统设置里设定当前公司的编号!"
        End If
    End Function
    ''' <summary>
    ''' Fills PriceCustomerCode from FL_GenerateFlowNo only when the code is empty. An empty result
    ''' from the generator leaves the code empty, and a code that is already set, including one kept
    ''' by CopyFromDB, is left alone.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strNo As String
        If strPriceCustomerCode = "" Then
            strNo = G_objService.FL_GenerateFlowNo(15, "")
            If strNo <> "" Then
                strPriceCustomerCode = strNo
            End If
        End If
    End Sub
    ''' <summary>
    ''' Fills contact, phone, fax and class type from the MTObject row whose ObjectNo equals the
    ''' customer number, writing the fields directly. An empty customer number or a missing row
    ''' leaves the previous values in place, so switching to an unknown customer keeps the old
    ''' contact data. Only the first matching row is read.
    ''' </summary>
    Private Sub SetCustomer()
        Dim rd As Recordset
        If strCustomerNo <> "" Then
            rd = G_objService.DB_ExecSelectSQL("Select LinkMan1,Tel1,Fax1,ClassType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'", False)
            If Not rd.EOF Then
                strContactor = G_objService.SB_MyTrim(rd.Fields("LinkMan1").Value)
                strTel = G_objService.SB_MyTrim(rd.Fields("Tel1").Value)
                strFax = G_objService.SB_MyTrim(rd.Fields("Fax1").Value)
                lClassType = G_objService.SB_MyTrim(rd.Fields("ClassType").Value)
            End If
        End If
    End Sub

End Class
