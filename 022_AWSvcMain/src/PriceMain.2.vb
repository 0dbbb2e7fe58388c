' Keeps one PriceMain row in memory and moves it to and from the database through the service
' passed to SetService. LoadFromDB fills the private fields from a Select by PriceID. The property
' setters edit those fields and move the object status from LOADED to LOADED_CHANGED, and SaveToDB
' uses that status to choose an Insert or an Update with a log statement. Delete removes the row
' together with its fee, air, voyage, port and PriceCon rows, while CopyFromDB turns a loaded row
' into an unsaved new one. Database work goes through G_objService, so SetService has to succeed
' first, and failures leave their text in strErrorMsg, read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

''' <summary>
''' The status held in lObjStatus decides every write. NEW_OBJ means the next SaveToDB inserts,
''' LOADED_CHANGED means it updates, and LOADED means there is nothing to write. DELETED, or any
''' other value, makes SaveToDB fail. The Index notes on the fields count them in declaration order
''' from 1 to 58, with PriceID at 1. They do not follow the order of the properties or of the SQL
''' column lists, so match columns by name rather than by index.
''' </summary>
Public Class PriceMain
    Inherits CalvoBex.SysBaseCargo
    '
    'System variables
    '
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Only appended to or overwritten by the methods below and never cleared, so ErrorMessage can
    ''' still hold text from an earlier failed call in front of the newest message.
    ''' </summary>
    Private strErrorMsg As String
    '
    'Business variables
    '
    'Index 1
        Dim lPriceID As Integer
    'Index 2
    Dim lPriAirID As Integer
    'Index 3
    Dim lPriceType As Integer
    'Index 4
    Dim lAirSeaType As Integer
    'Index 5
    Dim lImExType As Integer
    'Index 6
    Dim lTransModeType As Integer
    'Index 7
    Dim lWholePartType As Integer
    'Index 8
    Dim strLoadingPortNo As String
    'Index 9
    Dim strDeliveryPortNo As String
    'Index 10
    Dim strDepartmentNo As String
    'Index 11
    Dim strMakingPersonNo As String
    'Index 12
    Dim dtMakingDate As Date
    'Index 13
    Dim dtValidFromDate As Date
    'Index 14
    Dim dtValidToDate As Date
    'Index 15
    Dim strLinerNo As String
    'Index 16
    Dim strCarrierNo As String
    'Index 17
    Dim strOrderAgentNo As String
    'Index 18
    Dim strPortRegion As String
    'Index 19
    Dim strOperateNote As String
    'Index 20
    Dim strPayNote As String
    'Index 21
    Dim strPriceNote As String
    'Index 22
    Dim strFeeGrpCode As String
    'Index 23
    Dim strAllPortNos As String
    'Index 24
    Dim strAllVoys As String
    'Index 25
    Dim strAllPortNames As String
    'Index 26
    Dim strPriceCode As String
    'Index 27
    Dim strAllRelatePortNos As String
    'Index 28
    Dim strAllCountryNos As String
    'Index 29
    Dim lDefCurrType As Integer
    'Index 30
    Dim lDefAccType As Integer
    'Index 31
    Dim lDefCdtDbtType As Integer
    'Index 32
    Dim lDefObjType As Integer
    'Index 33
    Dim dtMainSearchDate As Date
    'Index 34
    Dim lIATAType As Integer
    'Index 35
    Dim lETDWeekType As Integer
    'Index 36
    Dim lCutWeekType As Integer
    'Index 37
    Dim lVoyDay As Integer
    'Index 38
    Dim strDisChargePortNo As String
    'Index 39
    Dim strTerminal As String
    'Index 40
    Dim dtLatestDate As Date
    'Index 41
    Dim strLatestPersonNo As String
    'Index 42
    Dim lDirectFlag As Integer
    'Index 43
    Dim lYSFlag As Integer
    'Index 44
    Dim strConfirmPersonNo As String
    'Index 45
    Dim strETDWeekTypeNote As String
    'Index 46
    Dim lDeliveryOKFlag As Integer
    'Index 47
    Dim lLinerOKFlag As Integer
    'Index 48
    Dim lCarrierOKFlag As Integer
    'Index 49
    Dim strShopNote As String
    'Index 50
    Dim strBookingNote As String
    'Index 51
    Dim strPortRegionNo As String
    'Index 52
    Dim lPriceStatus As Integer
    'Index 53
    Dim lBookStatus As Integer
    'Index 54
    Dim strDeliveryOKFlagNote As String
    'Index 55
    Dim strCarrierOKFlagNote As String
    'Index 56
    Dim strCityNo As String
    'Index 57
    Dim strDoorName As String
    'Index 58
    Dim strContainerType As String
    '
    '
    Private Sub Class_Initialize_Renamed()
        '
        'Set default for new
        '
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Construction runs ClearData through the initialize routine. A new object therefore starts as
    ''' NEW_OBJ with PriceID and PriAirID at -1, other integers at 0, strings empty and dates at
    ''' 1900-01-01. SetService still has to be called before any database method.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    '
    'Set Service
    '
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '
        'Test if DB connected?
        '
        If objSvc.DB_IsConnect() Then
            ' The service is kept only while its connection is up. When False is returned,
            ' whatever service was held before stays in place.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '
    'System Properties
    '
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            '
            'Set application tables according new value
            '
            If lObjStatus <> Value Then
                ' The state is set directly, with no check on the transition, so a caller can
                ' force the next SaveToDB down a chosen path. For example, setting NEW_OBJ on a
                ' loaded object makes SaveToDB insert a second row and replace PriceID with the
                ' new key.
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    '
    'Business Properties
    '
    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus, so changing only
            ' the key leaves the status as it was. GetUpdateSQL and DeleteOther both use lPriceID,
            ' so a new key set on a LOADED_CHANGED object sends the next Update to that other row.
            lPriceID = Value
        End Set
    End Property
    Public Property PriAirID() As Integer
        Get
            PriAirID = lPriAirID
        End Get
        Set(ByVal Value As Integer)
            ' Every business setter follows this pattern. The field is written, and
            ' ChangeObjStatus called, only when the new value differs. Assigning an equal value
            ' therefore leaves a LOADED object LOADED, and SaveToDB then sends nothing.
            If lPriAirID <> Value Then
                lPriAirID = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PriceType() As Integer
        Get
            PriceType = lPriceType
        End Get
        Set(ByVal Value As Integer)
            If lPriceType <> Value Then
                lPriceType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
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
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransModeType() As Integer
        Get
            TransModeType = lTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lTransModeType <> Value Then
                lTransModeType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WholePartType() As Integer
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal Value As String)
            ' The Visual Basic <> operator on strings treats Nothing and "" as equal, so replacing
            ' an empty string with Nothing is not counted as a change.
            If strLoadingPortNo <> Value Then
                strLoadingPortNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 10
    '
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 11
    '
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
    '
    'Properties accroding index 12
    '
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare to the tick, so a difference in time of day alone counts as a change.
            ' The SQL builders write only whole seconds, so a sub-second difference is marked as
            ' changed but is not stored.
            If dtMakingDate <> Value Then
                dtMakingDate = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 13
    '
    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal Value As Date)
            If dtValidFromDate <> Value Then
                dtValidFromDate = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 14
    '
    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal Value As Date)
            If dtValidToDate <> Value Then
                dtValidToDate = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 15
    '
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 16
    '
    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 17
    '
    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = strOrderAgentNo
        End Get
        Set(ByVal Value As String)
            If strOrderAgentNo <> Value Then
                strOrderAgentNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 18
    '
    Public Property PortRegion() As String
        Get
            PortRegion = strPortRegion
        End Get
        Set(ByVal Value As String)
            If strPortRegion <> Value Then
                strPortRegion = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 19
    '
    Public Property OperateNote() As String
        Get
            OperateNote = strOperateNote
        End Get
        Set(ByVal Value As String)
            If strOperateNote <> Value Then
                strOperateNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 20
    '
    Public Property PayNote() As String
        Get
            PayNote = strPayNote
        End Get
        Set(ByVal Value As String)
            If strPayNote <> Value Then
                strPayNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 21
    '
    Public Property PriceNote() As String
        Get
            PriceNote = strPriceNote
        End Get
        Set(ByVal Value As String)
            If strPriceNote <> Value Then
                strPriceNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AllPortNos() As String
        Get
            AllPortNos = strAllPortNos
        End Get
        Set(ByVal Value As String)
            If strAllPortNos <> Value Then
                strAllPortNos = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AllPortNames() As String
        Get
            AllPortNames = strAllPortNames
        End Get
        Set(ByVal Value As String)
            If strAllPortNames <> Value Then
                strAllPortNames = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 22
    '
    Public Property FeeGrpCode() As String
        Get
            FeeGrpCode = strFeeGrpCode
        End Get
        Set(ByVal Value As String)
            If strFeeGrpCode <> Value Then
                strFeeGrpCode = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'Properties accroding index 26
    '
    Public Property PriceCode() As String
        Get
            PriceCode = strPriceCode
        End Get
        Set(ByVal Value As String)
            If strPriceCode <> Value Then
                strPriceCode = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortNo <> Value Then
                strDeliveryPortNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '
    'Properties accroding index 24
    '
    Public Property AllVoys() As String
        Get
            AllVoys = strAllVoys
        End Get
        Set(ByVal Value As String)
            If strAllVoys <> Value Then
                strAllVoys = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '
    'Properties accroding index 27
    '
    Public Property AllRelatePortNos() As String
        Get
            AllRelatePortNos = strAllRelatePortNos
        End Get
        Set(ByVal Value As String)
            If strAllRelatePortNos <> Value Then
                strAllRelatePortNos = Value

                ChangeObjStatus()
            End If
        End Set
    End Property

    '
    'Properties accroding index 28
    '
    Public Property AllCountryNos() As String
        Get
            AllCountryNos = strAllCountryNos
        End Get
        Set(ByVal Value As String)
            If strAllCountryNos <> Value Then
                strAllCountryNos = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefCurrType() As Integer
        Get
            DefCurrType = lDefCurrType
        End Get
        Set(ByVal Value As Integer)
            If lDefCurrType <> Value Then
                lDefCurrType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefAccType() As Integer
        Get
            DefAccType = lDefAccType
        End Get
        Set(ByVal Value As Integer)
            If lDefAccType <> Value Then
                lDefAccType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefCdtDbtType() As Integer
        Get
            DefCdtDbtType = lDefCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lDefCdtDbtType <> Value Then
                lDefCdtDbtType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DefObjType() As Integer
        Get
            DefObjType = lDefObjType
        End Get
        Set(ByVal Value As Integer)
            If lDefObjType <> Value Then
                lDefObjType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MainSearchDate() As Date
        Get
            MainSearchDate = dtMainSearchDate
        End Get
        Set(ByVal Value As Date)
            If dtMainSearchDate <> Value Then
                dtMainSearchDate = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IATAType() As Integer
        Get
            IATAType = lIATAType
        End Get
        Set(ByVal Value As Integer)
            If lIATAType <> Value Then
                lIATAType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ETDWeekType() As Integer
        Get
            ETDWeekType = lETDWeekType
        End Get
        Set(ByVal Value As Integer)
            If lETDWeekType <> Value Then
                lETDWeekType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CutWeekType() As Integer
        Get
            CutWeekType = lCutWeekType
        End Get
        Set(ByVal Value As Integer)
            If lCutWeekType <> Value Then
                lCutWeekType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VoyDay() As Integer
        Get
            VoyDay = lVoyDay
        End Get
        Set(ByVal Value As Integer)
            If lVoyDay <> Value Then
                lVoyDay = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DisChargePortNo() As String
        Get
            DisChargePortNo = strDisChargePortNo
        End Get
        Set(ByVal Value As String)
            If strDisChargePortNo <> Value Then
                strDisChargePortNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Terminal() As String
        Get
            Terminal = strTerminal
        End Get
        Set(ByVal Value As String)
            If strTerminal <> Value Then
                strTerminal = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property DirectFlag() As Integer
        Get
            DirectFlag = lDirectFlag
        End Get
        Set(ByVal Value As Integer)
            If lDirectFlag <> Value Then
                lDirectFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property YSFlag() As Integer
        Get
            YSFlag = lYSFlag
        End Get
        Set(ByVal Value As Integer)
            If lYSFlag <> Value Then
                lYSFlag = Value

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
    Public Property ETDWeekTypeNote() As String
        Get
            ETDWeekTypeNote = strETDWeekTypeNote
        End Get
        Set(ByVal Value As String)
            If strETDWeekTypeNote <> Value Then
                strETDWeekTypeNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryOKFlag() As Integer
        Get
            DeliveryOKFlag = lDeliveryOKFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeliveryOKFlag <> Value Then
                lDeliveryOKFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LinerOKFlag() As Integer
        Get
            LinerOKFlag = lLinerOKFlag
        End Get
        Set(ByVal Value As Integer)
            If lLinerOKFlag <> Value Then
                lLinerOKFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarrierOKFlag() As Integer
        Get
            CarrierOKFlag = lCarrierOKFlag
        End Get
        Set(ByVal Value As Integer)
            If lCarrierOKFlag <> Value Then
                lCarrierOKFlag = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShopNote() As String
        Get
            ShopNote = strShopNote
        End Get
        Set(ByVal Value As String)
            If strShopNote <> Value Then
                strShopNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BookingNote() As String
        Get
            BookingNote = strBookingNote
        End Get
        Set(ByVal Value As String)
            If strBookingNote <> Value Then
                strBookingNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PortRegionNo() As String
        Get
            PortRegionNo = strPortRegionNo
        End Get
        Set(ByVal Value As String)
            If strPortRegionNo <> Value Then
                strPortRegionNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' PriceStatus and BookStatus are ordinary data columns saved like the other integers. They are
    ''' separate from ObjStatus, which alone decides what SaveToDB does.
    ''' </summary>
    Public Property PriceStatus() As Integer
        Get
            PriceStatus = lPriceStatus
        End Get
        Set(ByVal Value As Integer)
            If lPriceStatus <> Value Then
                lPriceStatus = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BookStatus() As Integer
        Get
            BookStatus = lBookStatus
        End Get
        Set(ByVal Value As Integer)
            If lBookStatus <> Value Then
                lBookStatus = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryOKFlagNote() As String
        Get
            DeliveryOKFlagNote = strDeliveryOKFlagNote
        End Get
        Set(ByVal Value As String)
            If strDeliveryOKFlagNote <> Value Then
                strDeliveryOKFlagNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarrierOKFlagNote() As String
        Get
            CarrierOKFlagNote = strCarrierOKFlagNote
        End Get
        Set(ByVal Value As String)
            If strCarrierOKFlagNote <> Value Then
                strCarrierOKFlagNote = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal Value As String)
            If strCityNo <> Value Then
                strCityNo = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DoorName() As String
        Get
            DoorName = strDoorName
        End Get
        Set(ByVal Value As String)
            If strDoorName <> Value Then
                strDoorName = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContainerType() As String
        Get
            ContainerType = strContainerType
        End Get
        Set(ByVal Value As String)
            If strContainerType <> Value Then
                strContainerType = Value

                ChangeObjStatus()
            End If
        End Set
    End Property
    '
    'DB Handling
    '
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        ' Any runtime error from here on, including one raised inside G_objService, jumps to
        ' ErrHandle, which wipes the whole object.
        On Error GoTo ErrHandle
        Dim bIsNew As Boolean

        ' A negative or omitted key falls back to the current PriceID. A new or cleared object
        ' holds -1 there, so calling LoadFromDB() on it returns False at the second check without
        ' touching the fields or the error text.
        If (lKey < 0) Then
            lKey = lPriceID
        End If

        If (lKey < 0) Then
            Return False
        End If

        bIsNew = False
        ' Without a live connection nothing is read, and the object is cleared through ErrHandle
        ' after the connection message is recorded.
        If G_objService.DB_IsConnect Then


            ' LoadDataFromDB fills the fields but leaves the key and status alone. Both are set
            ' here only after it succeeds, and on failure ErrHandle resets them with everything
            ' else.
            If LoadDataFromDB(lKey) Then
                lPriceID = lKey
                LoadFromDB = True
            Else
                ' A key with no row also goes to ErrHandle, so the object is cleared even though
                ' no runtime error occurred.
                GoTo ErrHandle
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' LOADED is set once the fields hold the stored values. Later setters then mark the object
        ' LOADED_CHANGED, and SaveToDB issues an Update for this key.
        lObjStatus = SysObjStatusConstants.LOADED
        Exit Function

ErrHandle:
        ' ClearData sets the status to NEW_OBJ and PriceID to -1. A SaveToDB right after a failed
        ' load therefore takes the insert path with the default values.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function
    ''' <summary>
    ''' Prepares this object to be saved as a new row copied from an existing one. It writes nothing
    ''' to the database itself; the copy exists only after SaveToDB inserts it.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


        '
        'Copy the data from db to this object
        '
        Dim bRc As Boolean

        ' Same key fallback as LoadFromDB. With no usable key, CopyFromDB returns False and leaves
        ' the object as it was.
        If (lKey < 0) Then
            lKey = lPriceID
        End If

        If (lKey < 0) Then
            Return False
        End If

        '
        'if load the same one with current, no necessary to reload
        '
        If (lKey = lPriceID And lObjStatus = SysObjStatusConstants.LOADED) Then
            ' Reuses the fields already in memory, so any edits made since the load are carried
            ' into the copy. lPriceID is cleared here, and SaveToDB sets it to the inserted ID.
            lPriceID = -1   'Just for new one
            lObjStatus = SysObjStatusConstants.NEW_OBJ
            Return True
        End If

        '
        'if load another one, do ...
        '
        bRc = LoadFromDB(lKey)
        ' This point is reached for any other key, and also for the same key when the status is
        ' not LOADED, so unsaved edits are replaced by the stored row. Example: a key of 5 on an
        ' object loaded from row 5 and then edited reloads row 5 first. On failure, LoadFromDB has
        ' already cleared the object.
        If bRc Then
            ' PriceCode, FeeGrpCode and PriAirID are kept from the source row. SetFlowNo only
            ' fills an empty PriceCode, so the inserted copy carries the same PriceCode and fee
            ' group code as the original. Delete later detects that shared group code.
            lPriceID = -1   'Just for new one
            lObjStatus = SysObjStatusConstants.NEW_OBJ

            Return True
        Else
            Return False

        End If

    End Function
    Public Function SaveToDB() As Boolean
        '
        'Usually, a object have at least two methods about saving, they are
        '   Update
        '       --Base on keys to update the record
        '   Insert
        '       --Insert a new record
        '
        Dim strSQL As String
        Dim strMsg As String

        SaveToDB = False
        strMsg = ""

        On Error GoTo ErrHandle
        '
        'prepare the sql stmt
        '
        If G_objService.DB_IsConnect Then
            ' The branch depends only on lObjStatus, not on whether lPriceID is set. A NEW_OBJ
            ' object that was given a PriceID through the setter is still inserted as a new row
            ' and then receives the new key.
            Select Case lObjStatus

            Case SysObjStatusConstants.NEW_OBJ
                '
                '
                SetFlowNo()
                ' SetFlowNo runs first so that a blank PriceCode gets a generated number, which
                ' goes into this Insert. An existing code, such as one kept by CopyFromDB, is left
                ' unchanged.
                strSQL = GetInsertSQL()
                ' DB_GetInsertID runs the Insert and returns the new key, and only a value above
                ' zero counts as success. When it returns zero or less, lPriceID holds that value
                ' and the status stays NEW_OBJ, so another SaveToDB tries the Insert again.
                ' Inserts write no log statement, unlike updates and deletes.
                lPriceID = G_objService.DB_GetInsertID(strSQL, False)
                If lPriceID > 0 Then
                    lObjStatus = SysObjStatusConstants.LOADED
                    SaveToDB = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo ErrHandle
                End If

            ' GetUpdateSQL appends the log statement after the Update. Both therefore reach the
            ' database in this one DB_ExecUpdateSQL call.
            Case SysObjStatusConstants.LOADED_CHANGED
                '
                'Make update sql
                '
                strSQL = GetUpdateSQL()
                'Execute the sql stmt
                '
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = SysObjStatusConstants.LOADED
                    SaveToDB = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo ErrHandle
                End If
            ' Nothing was edited since the load, so no SQL is sent and the save still counts as
            ' success.
            Case SysObjStatusConstants.LOADED

                SaveToDB = True
            ' DELETED, or any value outside the three cases above, is refused with an error text.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo ErrHandle
            End Select


        Else
                strErrorMsg = "没有数据库联结!"
                GoTo ErrHandle
            End If

            Exit Function
        
ErrHandle:
        ' Appends the runtime error text, if any, after the message set by the failing branch.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Works in three steps: load the row, run one batch of delete SQL, then delete the PriceCon
    ''' rows one at a time. On success the object is left blank.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle
        Dim bRc As Boolean
        Dim strSQL, strLogSQL As String

        ' As in LoadFromDB, a negative or omitted key falls back to PriceID. A key that is still
        ' negative stops here with an error text and no database call.
        If (lKey < 0) Then
            lKey = lPriceID
        End If

        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then

            '
            'Load data from db
            '
            bRc = LoadFromDB(lKey)
            ' LoadFromDB replaces every field with the stored row, so in-memory edits are lost
            ' even when lKey is the current PriceID. It also sets lPriceID to lKey and loads the
            ' stored strFeeGrpCode. The log line and DeleteOther below therefore refer to the row
            ' being deleted, and the group check uses the stored code.
            If bRc Then
                '
                'Make delete sql
                '
                strSQL = "Delete TsInputFee From TsInputFee,TsAutoFee Where TsInputFee.FeeGroupNo=TsAutoFee.FeeGroupNo And TsAutoFee.PriceID= " & lKey & vbCrLf
                ' The statements are joined with line breaks into one batch. The TsInputFee delete
                ' comes first because it finds its rows through a join on TsAutoFee, which this
                ' next statement removes; in the other order those fee rows could no longer be
                ' found.
                strSQL = strSQL & "Delete TsAutoFee Where PriceID= " & lKey & vbCrLf
                ' The main row and its PriceAir, PriceAirVoy and PricePort rows are matched by
                ' PriceID alone.
                strSQL = strSQL & "Delete PriceMain Where PriceID= " & lKey & vbCrLf
                strSQL = strSQL & "Delete PriceAir Where PriceID=" & lKey & vbCrLf
                strSQL = strSQL & "Delete PriceAirVoy Where PriceID=" & lKey & vbCrLf
                strSQL = strSQL & "Delete PricePort Where PriceID=" & lKey & vbCrLf
                ' Also removes fee rows filed directly under this record's own fee group code, not
                ' only those reached through TsAutoFee, unless the code is blank or another record
                ' still uses it.
                If strFeeGrpCode <> "" Then
                    Dim cmdGrp As New ADODB.Command
                    Dim rsGrp As ADODB.Recordset
                    cmdGrp.ActiveConnection = G_objService.DBConnection
                    ' The Command uses the connection object held by the service and takes its
                    ' values as parameters. It looks for any other PriceMain row with the trimmed
                    ' group code, leaving this key out.
                    cmdGrp.CommandText = "Select 1 From PriceMain Where FeeGrpCode=? And PriceID<>?"
                    cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@FeeGrpCode", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, 200, Trim(strFeeGrpCode)))
                    cmdGrp.Parameters.Append(cmdGrp.CreateParameter("@PriceID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lKey))
                    rsGrp = cmdGrp.Execute()
                    ' EOF means no other row uses the code, and only then is the direct TsInputFee
                    ' delete added, with the code quoted through SB_FormatSQLString. Example: when
                    ' rows 5 and 9 share a code, deleting 5 finds row 9, so that group's fee rows
                    ' stay.
                    If rsGrp.EOF Then strSQL = strSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "'" & (vbCrLf)
                    rsGrp.Close()
                End If

                ' The log statement, with the fixed arguments passed to GetAccLogSQL, is sent in
                ' the same call as the deletes.
                strSQL = strSQL & GetAccLogSQL(G_objService, lPriceID, 7001, "删除", "", "", "", "", 0D, -1, "", "")

                ' PriceCon rows are deleted one call each, only after the main batch has run.
            Else
                ' LoadFromDB has already cleared the object. This assignment replaces, rather than
                ' extends, any text it recorded.
                Delete = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If
            '
            'Execute the sql stmt
            '
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' DeleteOther reads lPriceID, which still equals the deleted key here, so it must
                ' run before the ClearData below resets it to -1. An error raised inside
                ' DeleteOther sends Delete to ErrHandle and returns False, although the batch has
                ' already run.
                Call DeleteOther()
                lObjStatus = SysObjStatusConstants.NEW_OBJ
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' On success the object ends blank with PriceID -1 and NEW_OBJ status. On the error paths
        ' that follow a successful load, the loaded values stay in memory.
        Call ClearData()

        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function
    ''' <summary>
    ''' Reads one row by key into every business field except lPriceID, leaving the key and the
    ''' status to LoadFromDB. The ByRef key is only read.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrHandle

        Dim objRs As ADODB.Recordset
        '
        'Select
        '
        objRs = G_objService.DB_ExecSelectSQL("Select * From PriceMain Where PriceID = " & lKey, False)
        '
        'parse the data
        '
        If objRs.EOF Then
            ' No matching row: returns False with every field untouched and the recordset closed.
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        Else
            ' True is set before parsing. If a field read fails, ErrHandle turns the result back
            ' to False, and the fields read up to that point stay overwritten.
            LoadDataFromDB = True
        End If
        ' Integers pass through SB_MyVal, strings through SB_MyTrim and dates through DB_MyDate.
        ' Each column named here must exist in the result of the Select *, or the read raises an
        ' error into ErrHandle.
        lPriAirID = G_objService.SB_MyVal(objRs.Fields("PriAirID").Value)
        lPriceType = G_objService.SB_MyVal(objRs.Fields("PriceType").Value)
        lAirSeaType = G_objService.SB_MyVal(objRs.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(objRs.Fields("ImExType").Value)
        lTransModeType = G_objService.SB_MyVal(objRs.Fields("TransModeType").Value)
        lWholePartType = G_objService.SB_MyVal(objRs.Fields("WholePartType").Value)
        strLoadingPortNo = G_objService.SB_MyTrim(objRs.Fields("LoadingPortNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        dtValidFromDate = G_objService.DB_MyDate(objRs.Fields("ValidFromDate").Value)
        dtValidToDate = G_objService.DB_MyDate(objRs.Fields("ValidToDate").Value)
        strLinerNo = G_objService.SB_MyTrim(objRs.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(objRs.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(objRs.Fields("OrderAgentNo").Value)
        strPortRegion = G_objService.SB_MyTrim(objRs.Fields("PortRegion").Value)
        strOperateNote = G_objService.SB_MyTrim(objRs.Fields("OperateNote").Value)
        strPayNote = G_objService.SB_MyTrim(objRs.Fields("PayNote").Value)
        strPriceNote = G_objService.SB_MyTrim(objRs.Fields("PriceNote").Value)
        strAllPortNos = G_objService.SB_MyTrim(objRs.Fields("AllPortNos").Value)
        strAllPortNames = G_objService.SB_MyTrim(objRs.Fields("AllPortNames").Value)
        strFeeGrpCode = G_objService.SB_MyTrim(objRs.Fields("FeeGrpCode").Value)
        strPriceCode = G_objService.SB_MyTrim(objRs.Fields("PriceCode").Value)
        strDeliveryPortNo = G_objService.SB_MyTrim(objRs.Fields("DeliveryPortNo").Value)
        strAllVoys = G_objService.SB_MyTrim(objRs.Fields("AllVoys").Value)
        strAllRelatePortNos = G_objService.SB_MyTrim(objRs.Fields("AllRelatePortNos").Value)
        strAllCountryNos = G_objService.SB_MyTrim(objRs.Fields("AllCountryNos").Value)
        lDefCurrType = G_objService.SB_MyVal(objRs.Fields("DefCurrType").Value)
        lDefAccType = G_objService.SB_MyVal(objRs.Fields("DefAccType").Value)
        lDefCdtDbtType = G_objService.SB_MyVal(objRs.Fields("DefCdtDbtType").Value)
        lDefObjType = G_objService.SB_MyVal(objRs.Fields("DefObjType").Value)
        dtMainSearchDate = G_objService.DB_MyDate(objRs.Fields("MainSearchDate").Value)
        lIATAType = G_objService.SB_MyVal(objRs.Fields("IATAType").Value)
        lETDWeekType = G_objService.SB_MyVal(objRs.Fields("ETDWeekType").Value)
        lCutWeekType = G_objService.SB_MyVal(objRs.Fields("CutWeekType").Value)
        lVoyDay = G_objService.SB_MyVal(objRs.Fields("VoyDay").Value)
        strDisChargePortNo = G_objService.SB_MyTrim(objRs.Fields("DisChargePortNo").Value)
        strTerminal = G_objService.SB_MyTrim(objRs.Fields("Terminal").Value)
        dtLatestDate = G_objService.DB_MyDate(objRs.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRs.Fields("LatestPersonNo").Value)
        lDirectFlag = G_objService.SB_MyVal(objRs.Fields("DirectFlag").Value)
        lYSFlag = G_objService.SB_MyVal(objRs.Fields("YSFlag").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(objRs.Fields("ConfirmPersonNo").Value)
        strETDWeekTypeNote = G_objService.SB_MyTrim(objRs.Fields("ETDWeekTypeNote").Value)
        lDeliveryOKFlag = G_objService.SB_MyVal(objRs.Fields("DeliveryOKFlag").Value)
        lLinerOKFlag = G_objService.SB_MyVal(objRs.Fields("LinerOKFlag").Value)
        lCarrierOKFlag = G_objService.SB_MyVal(objRs.Fields("CarrierOKFlag").Value)
        strShopNote = G_objService.SB_MyTrim(objRs.Fields("ShopNote").Value)
        strBookingNote = G_objService.SB_MyTrim(objRs.Fields("BookingNote").Value)
        strPortRegionNo = G_objService.SB_MyTrim(objRs.Fields("PortRegionNo").Value)
        lPriceStatus = G_objService.SB_MyVal(objRs.Fields("PriceStatus").Value)
        lBookStatus = G_objService.SB_MyVal(objRs.Fields("BookStatus").Value)
        strDeliveryOKFlagNote = G_objService.SB_MyTrim(objRs.Fields("DeliveryOKFlagNote").Value)
        strCarrierOKFlagNote = G_objService.SB_MyTrim(objRs.Fields("CarrierOKFlagNote").Value)
        strCityNo = G_objService.SB_MyTrim(objRs.Fields("CityNo").Value)
        strDoorName = G_objService.SB_MyTrim(objRs.Fields("DoorName").Value)
        strContainerType = G_objService.SB_MyTrim(objRs.Fields("ContainerType").Value)
        objRs.Close()
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only when one exists and is still open, since the error may be
        ' raised before the Select returns.
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        LoadDataFromDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Builds one Update covering every column except PriceID, keyed on the current lPriceID.
    ''' Integers go in as plain numbers, strings in single quotes after SB_FormatSQLString, and
    ''' dates as yyyy-MM-dd HH:mm:ss text. Example: a PriceType of 2 and the default ValidToDate
    ''' produce PriceType=2, and ValidToDate='1900-01-01 00:00:00',.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '
        'use skey as update keys
        '
        Dim s As String


        '
        'LoadingPortNo, DeliveryPortNo, DepartmentNo, MakingPersonNo, MakingDate, ValidFromDate, ValidToDate, LinerNo, CarrierNo, OrderAgentNo, PortRegion, OperateNote, PayNote, PriceNote, FeeGrpCode, AllPortNos, AllVoys, AllPortNames, PriceCode, AllRelatePortNos, AllCountryNos, DefCurrType, DefAccType, DefCdtDbtType, DefObjType, MainSearchDate, IATAType, ETDWeekType, CutWeekType, VoyDay, DisChargePortNo, Terminal, LatestDate, LatestPersonNo, DirectFlag, YSFlag, ConfirmPersonNo, ETDWeekTypeNote, DeliveryOKFlag, LinerOKFlag, CarrierOKFlag, ShopNote, BookingNote, PortRegionNo, PriceStatus, BookStatus, DeliveryOKFlagNote, CarrierOKFlagNote, CityNo, DoorName, ContainerType
        '

        s = "Update PriceMain Set "
        s = s & "PriAirID=" & lPriAirID & ","
        s = s & "PriceType=" & lPriceType & ","
        s = s & "AirSeaType=" & lAirSeaType & ","
        s = s & "ImExType=" & lImExType & ","
        s = s & "TransModeType=" & lTransModeType & ","
        s = s & "WholePartType=" & lWholePartType & ","
        s = s & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        s = s & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        s = s & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        s = s & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        s = s & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        s = s & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        s = s & "OperateNote='" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        s = s & "PayNote='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        s = s & "PriceNote='" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        s = s & "FeeGrpCode='" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "',"
        s = s & "AllPortNos='" & G_objService.SB_FormatSQLString(strAllPortNos) & "',"
        s = s & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        s = s & "AllVoys='" & G_objService.SB_FormatSQLString(strAllVoys) & "',"
        s = s & "AllPortNames='" & G_objService.SB_FormatSQLString(strAllPortNames) & "',"
        s = s & "PriceCode='" & G_objService.SB_FormatSQLString(strPriceCode) & "',"
        s = s & "AllRelatePortNos='" & G_objService.SB_FormatSQLString(strAllRelatePortNos) & "',"
        s = s & "AllCountryNos='" & G_objService.SB_FormatSQLString(strAllCountryNos) & "',"
        s = s & "DefCurrType=" & lDefCurrType & ","
        s = s & "DefAccType=" & lDefAccType & ","
        s = s & "DefCdtDbtType=" & lDefCdtDbtType & ","
        s = s & "DefObjType=" & lDefObjType & ","
        s = s & "MainSearchDate='" & Format(dtMainSearchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "IATAType=" & lIATAType & ","
        s = s & "ETDWeekType=" & lETDWeekType & ","
        s = s & "CutWeekType=" & lCutWeekType & ","
        s = s & "VoyDay=" & lVoyDay & ","
        s = s & "DisChargePortNo='" & G_objService.SB_FormatSQLString(strDisChargePortNo) & "',"
        s = s & "Terminal='" & G_objService.SB_FormatSQLString(strTerminal) & "',"
        s = s & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        s = s & "DirectFlag=" & lDirectFlag & ","
        s = s & "YSFlag=" & lYSFlag & ","
        s = s & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        s = s & "ETDWeekTypeNote='" & G_objService.SB_FormatSQLString(strETDWeekTypeNote) & "',"
        s = s & "DeliveryOKFlag=" & lDeliveryOKFlag & ","
        s = s & "LinerOKFlag=" & lLinerOKFlag & ","
        s = s & "CarrierOKFlag=" & lCarrierOKFlag & ","
        s = s & "ShopNote='" & G_objService.SB_FormatSQLString(strShopNote) & "',"
        s = s & "BookingNote='" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        s = s & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        s = s & "PriceStatus=" & lPriceStatus & ","
        s = s & "BookStatus=" & lBookStatus & ","
        s = s & "DeliveryOKFlagNote='" & G_objService.SB_FormatSQLString(strDeliveryOKFlagNote) & "',"
        s = s & "CarrierOKFlagNote='" & G_objService.SB_FormatSQLString(strCarrierOKFlagNote) & "',"
        s = s & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        s = s & "ContainerType='" & G_objService.SB_FormatSQLString(strContainerType) & "',"
        ' This last assignment has no trailing comma, so a column added after it must also add a
        ' comma here.
        s = s & "DoorName='" & G_objService.SB_FormatSQLString(strDoorName) & "'"

        ' The line break separates the Update from the log statement so that both run in one
        ' execute call from SaveToDB.
        s = s & " Where PriceID=" & lPriceID & vbCrLf

        'Insert log
        s = s & GetAccLogSQL(G_objService, lPriceID, 7000, "修改", "", "", "", "", 0D, -1, "", "")

        GetUpdateSQL = s
    End Function

    ''' <summary>
    ''' Builds a single Insert of the 57 non-key columns. PriceID is not supplied; SaveToDB reads it
    ''' back through DB_GetInsertID. Unlike GetUpdateSQL, no log statement is added.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '
        'use all properties to make the insert stmt
        '
        Dim s As String

        '
        'LoadingPortNo, DeliveryPortNo, DepartmentNo, MakingPersonNo, MakingDate, ValidFromDate, ValidToDate, LinerNo, CarrierNo, OrderAgentNo, PortRegion, OperateNote, PayNote, PriceNote, FeeGrpCode, AllPortNos, AllVoys, AllPortNames, PriceCode, AllRelatePortNos, AllCountryNos, DefCurrType, DefAccType, DefCdtDbtType, DefObjType, MainSearchDate, IATAType, ETDWeekType, CutWeekType, VoyDay, DisChargePortNo, Terminal, LatestDate, LatestPersonNo, DirectFlag, YSFlag, ConfirmPersonNo, ETDWeekTypeNote, DeliveryOKFlag, LinerOKFlag, CarrierOKFlag, ShopNote, BookingNote, PortRegionNo, PriceStatus, BookStatus, DeliveryOKFlagNote, CarrierOKFlagNote, CityNo, DoorName, ContainerType
        '
        s = "Insert Into PriceMain ("
        s = s & "PriAirID,"
        s = s & "PriceType,"
        s = s & "AirSeaType,"
        s = s & "ImExType,"
        s = s & "TransModeType,"
        s = s & "WholePartType,"
        s = s & "LoadingPortNo,"
        s = s & "DeliveryPortNo,"
        s = s & "DepartmentNo,"
        s = s & "MakingPersonNo,"
        s = s & "MakingDate,"
        s = s & "ValidFromDate,"
        s = s & "ValidToDate,"
        s = s & "LinerNo,"
        s = s & "CarrierNo,"
        s = s & "OrderAgentNo,"
        s = s & "PortRegion,"
        s = s & "OperateNote,"
        s = s & "PayNote,"
        s = s & "PriceNote,"
        s = s & "FeeGrpCode,"
        s = s & "AllPortNos,"
        s = s & "AllVoys,"
        s = s & "AllPortNames,"
        s = s & "PriceCode,"
        s = s & "AllRelatePortNos,"
        s = s & "AllCountryNos,"
        s = s & "DefCurrType,"
        s = s & "DefAccType,"
        s = s & "DefCdtDbtType,"
        s = s & "DefObjType,"
        s = s & "MainSearchDate,"
        s = s & "IATAType,"
        s = s & "ETDWeekType,"
        s = s & "CutWeekType,"
        s = s & "VoyDay,"
        s = s & "DisChargePortNo,"
        s = s & "Terminal,"
        s = s & "LatestDate,"
        s = s & "LatestPersonNo,"
        s = s & "DirectFlag,"
        s = s & "YSFlag,"
        s = s & "ConfirmPersonNo,"
        s = s & "ETDWeekTypeNote,"
        s = s & "DeliveryOKFlag,"
        s = s & "LinerOKFlag,"
        s = s & "CarrierOKFlag,"
        s = s & "ShopNote,"
        s = s & "BookingNote,"
        s = s & "PortRegionNo,"
        s = s & "PriceStatus,"
        s = s & "BookStatus,"
        s = s & "DeliveryOKFlagNote,"
        s = s & "CarrierOKFlagNote,"
        s = s & "CityNo,"
        s = s & "DoorName,"
        s = s & "ContainerType"
        ' The values must follow exactly the order of the column list above. That order differs
        ' from GetUpdateSQL: DeliveryPortNo comes right after LoadingPortNo, and DoorName comes
        ' before ContainerType. A new column has to go in at the same position in both lists.
        s = s & ") Values("
        s = s & lPriAirID & ","
        s = s & lPriceType & ","
        s = s & lAirSeaType & ","
        s = s & lImExType & ","
        s = s & lTransModeType & ","
        s = s & lWholePartType & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        s = s & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strAllPortNos) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strAllVoys) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strAllPortNames) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPriceCode) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strAllRelatePortNos) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strAllCountryNos) & "',"
        s = s & lDefCurrType & ","
        s = s & lDefAccType & ","
        s = s & lDefCdtDbtType & ","
        s = s & lDefObjType & ","
        s = s & "'" & Format(dtMainSearchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & lIATAType & ","
        s = s & lETDWeekType & ","
        s = s & lCutWeekType & ","
        s = s & lVoyDay & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strDisChargePortNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strTerminal) & "',"
        s = s & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        s = s & lDirectFlag & ","
        s = s & lYSFlag & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strETDWeekTypeNote) & "',"
        s = s & lDeliveryOKFlag & ","
        s = s & lLinerOKFlag & ","
        s = s & lCarrierOKFlag & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strShopNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        s = s & lPriceStatus & ","
        s = s & lBookStatus & ","
        s = s & "'" & G_objService.SB_FormatSQLString(strDeliveryOKFlagNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strCarrierOKFlagNote) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        s = s & "'" & G_objService.SB_FormatSQLString(strDoorName) & "',"
        ' ContainerType is read through its property here, and the getter returns the same field
        ' the other lines read directly.
        s = s & "'" & G_objService.SB_FormatSQLString(ContainerType) & "'"
        s = s & ")"

        GetInsertSQL = s
    End Function

    ''' <summary>
    ''' Resets every field, sets the status to NEW_OBJ and both keys to -1, and touches nothing in
    ''' the database.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        '
        'Clear properties with default values
        '
        lObjStatus = SysObjStatusConstants.NEW_OBJ
        lPriceID = -1
        ' lPriAirID defaults to -1, whereas the other integer fields default to 0.
        lPriAirID = -1
        lPriceType = 0
        lAirSeaType = 0
        lImExType = 0
        lTransModeType = 0
        lWholePartType = 0
        strLoadingPortNo = ""
        strDeliveryPortNo = ""
        strDepartmentNo = ""
        strMakingPersonNo = ""
        ' Under Option Strict Off the text 1900-01-01 converts to a Date. The SQL builders write
        ' this default back as 1900-01-01 00:00:00.
        dtMakingDate = "1900-01-01"
        dtValidFromDate = "1900-01-01"
        dtValidToDate = "1900-01-01"
        strLinerNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        strPortRegion = ""
        strOperateNote = ""
        strPayNote = ""
        strPriceNote = ""
        strAllPortNos = ""
        strAllVoys = ""
        strAllPortNames = ""
        strFeeGrpCode = ""
        strPriceCode = ""
        strAllRelatePortNos = ""
        strAllCountryNos = ""
        lDefCurrType = 0
        lDefAccType = 0
        lDefCdtDbtType = 0
        lDefObjType = 0
        dtMainSearchDate = "1900-01-01"
        lIATAType = 0
        lETDWeekType = 0
        lCutWeekType = 0
        lVoyDay = 0
        strDisChargePortNo = ""
        strTerminal = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lDirectFlag = 0
        lYSFlag = 0
        strConfirmPersonNo = ""
        strETDWeekTypeNote = ""
        lDeliveryOKFlag = 0
        lLinerOKFlag = 0
        lCarrierOKFlag = 0
        strShopNote = ""
        strBookingNote = ""
        strPortRegionNo = ""
        lPriceStatus = 0
        lBookStatus = 0
        strDeliveryOKFlagNote = ""
        strCarrierOKFlagNote = ""
        strCityNo = ""
        strDoorName = ""
        strContainerType = ""
    End Sub
    Private Sub SetDefaultNew()

        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only LOADED moves, and it moves to LOADED_CHANGED. A NEW_OBJ object stays new so it is still
    ''' inserted, and DELETED stays DELETED, which SaveToDB refuses.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
        Case SysObjStatusConstants.NEW_OBJ
            '
            'Don't change here
            '
        Case SysObjStatusConstants.LOADED_CHANGED
            '
            'Don't need to change
            '
        Case SysObjStatusConstants.LOADED
            lObjStatus = SysObjStatusConstants.LOADED_CHANGED
        Case SysObjStatusConstants.DELETED
            '
            'Nothing need to do
            '
        End Select
    End Sub
    ''' <summary>
    ''' Saves a blank PriceAir row first and copies its PriAirID into this object, so a following
    ''' Insert of PriceMain carries the link. The field is written directly, so the status does not
    ''' change. If the PriceAir save fails, lPriAirID keeps its old value.
    ''' </summary>
    Private Sub PreInsert()
        '
        'Insert all the new record with BLANK
        '   These record will be used for insert operations
        '
        Dim objPriAir As New PriceAir
        objPriAir.SetService(G_objService)
        objPriAir.ObjStatus = SysObjStatusConstants.NEW_OBJ
        objPriAir.ClearData(False)
        If objPriAir.SaveToDB Then
            lPriAirID = objPriAir.PriAirID
        End If
    End Sub
    ''' <summary>
    ''' Collects the PriConID values stored under the current lPriceID into a comma list, then
    ''' deletes each one through its own PriceCon call. Example: IDs 12 and 15 give "12,15,", which
    ''' is cut to "12,15" and deleted one at a time.
    ''' </summary>
    Private Sub DeleteOther()
        Dim s As String
        Dim strPriConIDs As String
        '
        'Delete conlist
        '
        Dim objRs As ADODB.Recordset
        Dim i, l As Integer
        Dim objPriceCon As PriceCon
        strPriConIDs = ""
        objPriceCon = New PriceCon
        s = ""
        objPriceCon.SetService(G_objService)
        objRs = G_objService.DB_ExecSelectSQL("Select PriConID From PriceCon Where PriceID=" & lPriceID, False)
        While Not objRs.EOF
            s = s & objRs.Fields("PriConID").Value & ","
            objRs.MoveNext()
        End While
        objRs.Close()
        '
        If s <> "" Then
            ' Drops the trailing comma. The surrounding If matters because Left would raise an
            ' error on an empty list, where the length would be -1.
            s = Left(s, Len(s) - 1)
            l = G_objService.SB_SeperateGetCount(s, ",")
            For i = 1 To l
                ' Val turns each item back into a number for PriceCon.Delete. The same PriceCon
                ' object is reused for every key.
                objPriceCon.Delete(Val(G_objService.SB_SeperateGetItem(s, i, ",")))
            Next
        End If

    End Sub
    ''' <summary>
    ''' Needs a saved lPriceID. It sets the field and writes it straight to the row with its own
    ''' Update, bypassing status tracking, so ObjStatus stays as it was.
    ''' </summary>
    Private Sub MakingTsFeeGroupCode()
        strFeeGrpCode = GetFeeGroupNo(0, lPriceID)
        G_objService.DB_ExecUpdateSQL("Update PriceMain Set FeeGrpCode='" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "' Where PriceID = " & lPriceID, False)
    End Sub

    ''' <summary>
    ''' Fills an empty PriceCode from FL_GenerateFlowNo and never replaces an existing code. An
    ''' empty result leaves the code empty, so the Insert goes out with a blank PriceCode.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String
        If strPriceCode = "" Then
            strFlowNo = G_objService.FL_GenerateFlowNo(110, "")
            If strFlowNo <> "" Then
                strPriceCode = strFlowNo
            End If
        End If
    End Sub
End Class
