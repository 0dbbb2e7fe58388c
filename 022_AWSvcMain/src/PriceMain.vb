' Holds one PriceMain row in fields and tracks in lObjStatus whether it is new, changed or saved.
' It reads, inserts, updates and deletes that row with SQL run through G_objService, which
' SetService assigns and every database method here uses. LoadFromDB fills the fields and marks
' them Saved, the property setters turn Saved into Modify, and SaveToDB then inserts or updates
' according to that status. An insert is followed by a price code from SetFlowNo, a fee group code
' written back by MakingTsFeeGroupCode and, for PriceType other than 1, a linked PriceAir row.
' Delete removes the row and its dependent rows in one batch, then its PriceCon rows.
Option Strict Off
Option Explicit On 

Imports CalvoBex.SysConst
Imports CalvoBex

Public Class PriceMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB reads to choose insert, update or no SQL. LoadFromDB and
    ''' successful saves set it to Saved. ClearData, Delete and CopyFromDB set it to New.
    ''' ChangeObjStatus turns Saved into Modify when a property value really changes.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Some failure paths first assign a fixed message and then append ErrorToString(); others only
    ''' append. Text left by an earlier failed call therefore stays in front of the new text.
    ''' ClearData does not touch this field.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Database key of the loaded row, and -1 after ClearData. LoadFromDB, CopyFromDB and Delete
    ''' fall back to it when called without a key, and they treat any negative value as having no
    ''' key at all.
    ''' </summary>
    Private lPriceID As Integer
    ''' <summary>
    ''' Key of the linked PriceAir row, and -1 after ClearData. For a PriceType other than 1,
    ''' SaveToDB loads PriceAir by this key after the insert. PreInsert fills it from a newly saved
    ''' PriceAir.
    ''' </summary>
    Private lPriAirID As Integer
    ''' <summary>
    ''' Only the value 1 is tested in this class. Any other value makes a successful insert also
    ''' save a PriceAir row linked to the new price.
    ''' </summary>
    Private lPriceType As Integer
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lTransModeType As Integer
    Private lWholePartType As Integer
    Private strLoadingPortNo As String
    Private strDeliveryPortNo As String
    Private strDepartmentNo As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private dtValidFromDate As Date
    Private dtValidToDate As Date
    Private strLinerNo As String
    Private strCarrierNo As String
    Private strOrderAgentNo As String
    Private strPortRegion As String
    Private strOperateNote As String
    Private strPayNote As String
    Private strPriceNote As String
    ''' <summary>
    ''' Replaced after every successful insert by MakingTsFeeGroupCode, so the value written by the
    ''' INSERT lasts only until that follow-up update. Delete uses it to remove the TsInputFee rows
    ''' of the same group.
    ''' </summary>
    Private strFeeGrpCode As String
    Private strAllPortNos As String
    Private strAllVoys As String
    Private strAllPortNames As String
    ''' <summary>
    ''' SetFlowNo fills it at insert time, but only when it is empty. A copy made by CopyFromDB
    ''' keeps the source's code, because nothing on that path empties it.
    ''' </summary>
    Private strPriceCode As String
    Private strAllRelatePortNos As String
    Private strAllCountryNos As String
    Private lDefCurrType As Integer
    Private lDefAccType As Integer
    Private lDefCdtDbtType As Integer
    Private lDefObjType As Integer
    Private dtMainSearchDate As Date
    Private lIATAType As Integer
    Private lETDWeekType As Integer
    Private lCutWeekType As Integer
    Private lVoyDay As Integer
    Private strDisChargePortNo As String
    Private strTerminal As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lDirectFlag As Integer
    Private lYSFlag As Integer
    Private strConfirmPersonNo As String
    Private strETDWeekTypeNote As String
    Private lDeliveryOKFlag As Integer
    Private lLinerOKFlag As Integer
    Private lCarrierOKFlag As Integer
    Private strShopNote As String
    Private strBookingNote As String
    Private strPortRegionNo As String
    Private lPriceStatus As Integer
    Private lBookStatus As Integer
    Private strDeliveryOKFlagNote As String
    Private strCarrierOKFlagNote As String
    Private strCityNo As String
    Private strDoorName As String
    Private strContainerType As String

    ''' <summary>
    ''' Runs from the constructor, so a new object starts with ClearData's defaults: status New,
    ''' both keys -1, empty strings, zero numbers and dates of 1900-01-01.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        SetDefaultNew()
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports an open connection. On False, G_objService keeps
    ''' whatever it held before. Call this before any load, save or delete, because all of them go
    ''' through G_objService.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal newVal As SysObjStatusConstants)
            ' Writes the status directly, without ChangeObjStatus, so a caller can force any
            ' state. For example, setting Modify makes the next SaveToDB run a full UPDATE even
            ' when no field changed.
            If lObjStatus <> newVal Then
                lObjStatus = newVal
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' This is the only data property whose setter does not call ChangeObjStatus. Assigning a key
    ''' to a Saved object leaves it Saved, and SaveToDB then writes nothing until some other
    ''' property changes. GetUpdateSQL and Delete use the key as set here.
    ''' </summary>
    Public Property PriceID() As Integer
        Get
            PriceID = lPriceID
        End Get
        Set(ByVal newVal As Integer)
            lPriceID = newVal
        End Set
    End Property

    Public Property PriAirID() As Integer
        Get
            PriAirID = lPriAirID
        End Get
        Set(ByVal newVal As Integer)
            ' Each data setter follows this pattern: it stores the value and calls ChangeObjStatus
            ' only when the value differs. Reassigning the current value leaves a Saved object
            ' Saved, and SaveToDB then issues no SQL.
            If lPriAirID <> newVal Then
                lPriAirID = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriceType() As Integer
        Get
            PriceType = lPriceType
        End Get
        Set(ByVal newVal As Integer)
            If lPriceType <> newVal Then
                lPriceType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal newVal As Integer)
            If lAirSeaType <> newVal Then
                lAirSeaType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal newVal As Integer)
            If lImExType <> newVal Then
                lImExType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransModeType() As Integer
        Get
            TransModeType = lTransModeType
        End Get
        Set(ByVal newVal As Integer)
            If lTransModeType <> newVal Then
                lTransModeType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WholePartType() As Integer
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal newVal As Integer)
            If lWholePartType <> newVal Then
                lWholePartType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LoadingPortNo() As String
        Get
            LoadingPortNo = strLoadingPortNo
        End Get
        Set(ByVal newVal As String)
            ' In Visual Basic the <> operator treats Nothing and "" as equal. Assigning Nothing to
            ' an empty string field therefore neither stores Nothing nor marks the object changed.
            If strLoadingPortNo <> newVal Then
                strLoadingPortNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal newVal As String)
            If strDepartmentNo <> newVal Then
                strDepartmentNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal newVal As String)
            If strMakingPersonNo <> newVal Then
                strMakingPersonNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal newVal As Date)
            ' Dates compare to the tick, so a value that differs only in time of day counts as a
            ' change. The SQL builders write it only to the second, using the format yyyy-MM-dd
            ' HH:mm:ss.
            If dtMakingDate <> newVal Then
                dtMakingDate = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidFromDate() As Date
        Get
            ValidFromDate = dtValidFromDate
        End Get
        Set(ByVal newVal As Date)
            If dtValidFromDate <> newVal Then
                dtValidFromDate = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ValidToDate() As Date
        Get
            ValidToDate = dtValidToDate
        End Get
        Set(ByVal newVal As Date)
            If dtValidToDate <> newVal Then
                dtValidToDate = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal newVal As String)
            If strLinerNo <> newVal Then
                strLinerNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal newVal As String)
            If strCarrierNo <> newVal Then
                strCarrierNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = strOrderAgentNo
        End Get
        Set(ByVal newVal As String)
            If strOrderAgentNo <> newVal Then
                strOrderAgentNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegion() As String
        Get
            PortRegion = strPortRegion
        End Get
        Set(ByVal newVal As String)
            If strPortRegion <> newVal Then
                strPortRegion = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateNote() As String
        Get
            OperateNote = strOperateNote
        End Get
        Set(ByVal newVal As String)
            If strOperateNote <> newVal Then
                strOperateNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayNote() As String
        Get
            PayNote = strPayNote
        End Get
        Set(ByVal newVal As String)
            If strPayNote <> newVal Then
                strPayNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriceNote() As String
        Get
            PriceNote = strPriceNote
        End Get
        Set(ByVal newVal As String)
            If strPriceNote <> newVal Then
                strPriceNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllPortNos() As String
        Get
            AllPortNos = strAllPortNos
        End Get
        Set(ByVal newVal As String)
            If strAllPortNos <> newVal Then
                strAllPortNos = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllPortNames() As String
        Get
            AllPortNames = strAllPortNames
        End Get
        Set(ByVal newVal As String)
            If strAllPortNames <> newVal Then
                strAllPortNames = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A value set here before an insert goes into the INSERT and is then overwritten by
    ''' MakingTsFeeGroupCode. On an update it is written exactly as given.
    ''' </summary>
    Public Property FeeGrpCode() As String
        Get
            FeeGrpCode = strFeeGrpCode
        End Get
        Set(ByVal newVal As String)
            If strFeeGrpCode <> newVal Then
                strFeeGrpCode = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If this is left empty on a new object, SaveToDB's call to SetFlowNo generates it before the
    ''' INSERT is built. A non-empty value is kept as it is.
    ''' </summary>
    Public Property PriceCode() As String
        Get
            PriceCode = strPriceCode
        End Get
        Set(ByVal newVal As String)
            If strPriceCode <> newVal Then
                strPriceCode = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryPortNo() As String
        Get
            DeliveryPortNo = strDeliveryPortNo
        End Get
        Set(ByVal newVal As String)
            If strDeliveryPortNo <> newVal Then
                strDeliveryPortNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllVoys() As String
        Get
            AllVoys = strAllVoys
        End Get
        Set(ByVal newVal As String)
            If strAllVoys <> newVal Then
                strAllVoys = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property AllRelatePortNos() As String
        Get
            AllRelatePortNos = strAllRelatePortNos
        End Get
        Set(ByVal newVal As String)
            If strAllRelatePortNos <> newVal Then
                strAllRelatePortNos = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AllCountryNos() As String
        Get
            AllCountryNos = strAllCountryNos
        End Get
        Set(ByVal newVal As String)
            If strAllCountryNos <> newVal Then
                strAllCountryNos = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefCurrType() As Integer
        Get
            DefCurrType = lDefCurrType
        End Get
        Set(ByVal newVal As Integer)
            If lDefCurrType <> newVal Then
                lDefCurrType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefAccType() As Integer
        Get
            DefAccType = lDefAccType
        End Get
        Set(ByVal newVal As Integer)
            If lDefAccType <> newVal Then
                lDefAccType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefCdtDbtType() As Integer
        Get
            DefCdtDbtType = lDefCdtDbtType
        End Get
        Set(ByVal newVal As Integer)
            If lDefCdtDbtType <> newVal Then
                lDefCdtDbtType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefObjType() As Integer
        Get
            DefObjType = lDefObjType
        End Get
        Set(ByVal newVal As Integer)
            If lDefObjType <> newVal Then
                lDefObjType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MainSearchDate() As Date
        Get
            MainSearchDate = dtMainSearchDate
        End Get
        Set(ByVal newVal As Date)
            If dtMainSearchDate <> newVal Then
                dtMainSearchDate = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IATAType() As Integer
        Get
            IATAType = lIATAType
        End Get
        Set(ByVal newVal As Integer)
            If lIATAType <> newVal Then
                lIATAType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ETDWeekType() As Integer
        Get
            ETDWeekType = lETDWeekType
        End Get
        Set(ByVal newVal As Integer)
            If lETDWeekType <> newVal Then
                lETDWeekType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CutWeekType() As Integer
        Get
            CutWeekType = lCutWeekType
        End Get
        Set(ByVal newVal As Integer)
            If lCutWeekType <> newVal Then
                lCutWeekType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VoyDay() As Integer
        Get
            VoyDay = lVoyDay
        End Get
        Set(ByVal newVal As Integer)
            If lVoyDay <> newVal Then
                lVoyDay = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DisChargePortNo() As String
        Get
            DisChargePortNo = strDisChargePortNo
        End Get
        Set(ByVal newVal As String)
            If strDisChargePortNo <> newVal Then
                strDisChargePortNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Terminal() As String
        Get
            Terminal = strTerminal
        End Get
        Set(ByVal newVal As String)
            If strTerminal <> newVal Then
                strTerminal = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal newVal As Date)
            If dtLatestDate <> newVal Then
                dtLatestDate = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal newVal As String)
            If strLatestPersonNo <> newVal Then
                strLatestPersonNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DirectFlag() As Integer
        Get
            DirectFlag = lDirectFlag
        End Get
        Set(ByVal newVal As Integer)
            If lDirectFlag <> newVal Then
                lDirectFlag = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property YSFlag() As Integer
        Get
            YSFlag = lYSFlag
        End Get
        Set(ByVal newVal As Integer)
            If lYSFlag <> newVal Then
                lYSFlag = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal newVal As String)
            If strConfirmPersonNo <> newVal Then
                strConfirmPersonNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ETDWeekTypeNote() As String
        Get
            ETDWeekTypeNote = strETDWeekTypeNote
        End Get
        Set(ByVal newVal As String)
            If strETDWeekTypeNote <> newVal Then
                strETDWeekTypeNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryOKFlag() As Integer
        Get
            DeliveryOKFlag = lDeliveryOKFlag
        End Get
        Set(ByVal newVal As Integer)
            If lDeliveryOKFlag <> newVal Then
                lDeliveryOKFlag = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinerOKFlag() As Integer
        Get
            LinerOKFlag = lLinerOKFlag
        End Get
        Set(ByVal newVal As Integer)
            If lLinerOKFlag <> newVal Then
                lLinerOKFlag = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierOKFlag() As Integer
        Get
            CarrierOKFlag = lCarrierOKFlag
        End Get
        Set(ByVal newVal As Integer)
            If lCarrierOKFlag <> newVal Then
                lCarrierOKFlag = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ShopNote() As String
        Get
            ShopNote = strShopNote
        End Get
        Set(ByVal newVal As String)
            If strShopNote <> newVal Then
                strShopNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BookingNote() As String
        Get
            BookingNote = strBookingNote
        End Get
        Set(ByVal newVal As String)
            If strBookingNote <> newVal Then
                strBookingNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PortRegionNo() As String
        Get
            PortRegionNo = strPortRegionNo
        End Get
        Set(ByVal newVal As String)
            If strPortRegionNo <> newVal Then
                strPortRegionNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PriceStatus() As Integer
        Get
            PriceStatus = lPriceStatus
        End Get
        Set(ByVal newVal As Integer)
            If lPriceStatus <> newVal Then
                lPriceStatus = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BookStatus() As Integer
        Get
            BookStatus = lBookStatus
        End Get
        Set(ByVal newVal As Integer)
            If lBookStatus <> newVal Then
                lBookStatus = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeliveryOKFlagNote() As String
        Get
            DeliveryOKFlagNote = strDeliveryOKFlagNote
        End Get
        Set(ByVal newVal As String)
            If strDeliveryOKFlagNote <> newVal Then
                strDeliveryOKFlagNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CarrierOKFlagNote() As String
        Get
            CarrierOKFlagNote = strCarrierOKFlagNote
        End Get
        Set(ByVal newVal As String)
            If strCarrierOKFlagNote <> newVal Then
                strCarrierOKFlagNote = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CityNo() As String
        Get
            CityNo = strCityNo
        End Get
        Set(ByVal newVal As String)
            If strCityNo <> newVal Then
                strCityNo = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DoorName() As String
        Get
            DoorName = strDoorName
        End Get
        Set(ByVal newVal As String)
            If strDoorName <> newVal Then
                strDoorName = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetInsertSQL reads this property rather than the field. Both return strContainerType.
    ''' </summary>
    Public Property ContainerType() As String
        Get
            ContainerType = strContainerType
        End Get
        Set(ByVal newVal As String)
            If strContainerType <> newVal Then
                strContainerType = newVal
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row lKey into the fields; when lKey is omitted or negative, it uses the current
    ''' lPriceID instead. If both are negative it returns False without touching the fields or the
    ''' error text. On success it stores the key and sets Saved directly, bypassing ChangeObjStatus.
    ''' Any failure, including a missing row, ends in ClearData. For example, LoadFromDB() with
    ''' lPriceID 42 reloads row 42 and discards unsaved edits.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean ';读入数据
        On Error GoTo ErrorHandle
        Dim bSuccess As Boolean

        If lKey < 0 Then
            lKey = lPriceID
        End If

        If lKey < 0 Then
            Exit Function
        End If

        bSuccess = False
        ' LoadDataFromDB fills the fields but not lPriceID. The key is copied here only after a
        ' row was found.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lPriceID = lKey
                bSuccess = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        lObjStatus = SysObjStatusConstants.cSysObjStatusSaved
        LoadFromDB = bSuccess
        Exit Function
ErrorHandle:
        ' After a failure the object is empty and New with lPriceID -1, not in the state it had
        ' before the call.
        ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Turns a stored row into a template for a new one. After loading, the key becomes -1 and the
    ''' status New, so the next SaveToDB inserts a fresh row with the same field values. A negative
    ''' key returns False with no message. A failed load leaves the object cleared by LoadFromDB.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lPriceID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        Else
            ' When the key asked for is the record already loaded and unchanged, nothing is
            ' reloaded. The object loses its key and is flagged New, and SaveToDB gives it the
            ' insert ID.
            If (lKey = lPriceID) And (lObjStatus = SysObjStatusConstants.cSysObjStatusSaved) Then
                lPriceID = -1
                lObjStatus = SysObjStatusConstants.cSysObjStatusNew
                CopyFromDB = True
            Else
                ' The copy keeps the source's strPriceCode and strFeeGrpCode. SetFlowNo does not
                ' replace a non-empty price code, so the inserted copy carries the source's price
                ' code. The fee group code is rebuilt after the insert.
                If LoadFromDB(lKey) Then
                    lPriceID = -1
                    lObjStatus = SysObjStatusConstants.cSysObjStatusNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on lObjStatus: New inserts, Modify updates every column, Saved returns True
    ''' without SQL, and any other state fails. Errors raised inside, including the exception thrown
    ''' by MakingTsFeeGroupCode, reach ErrorHandle through On Error, and the method returns False.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSQL As String
        Dim strGetSql As String
        On Error GoTo ErrorHandle
        strGetSql = ""
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.cSysObjStatusNew
                    ' Runs before GetInsertSQL so that a generated price code goes into the INSERT
                    ' itself rather than needing a second update.
                    SetFlowNo()
                    strSQL = GetInsertSQL()
                    ' Any returned key of 0 or less counts as a failed insert, and lPriceID keeps
                    ' that value.
                    lPriceID = G_objService.DB_GetInsertID(strSQL, False)
                    If lPriceID > 0 Then
                        ' The status becomes Saved before the follow-up steps run. If the fee
                        ' group update or the PriceAir save then fails, SaveToDB returns False
                        ' although the row exists. A second SaveToDB call takes the Saved branch
                        ' and returns True without repeating those steps.
                        lObjStatus = SysObjStatusConstants.cSysObjStatusSaved
                        ' This runs after the insert because the fee group code is built from the
                        ' new lPriceID. It writes FeeGrpCode back with its own update, and a failed
                        ' update makes SaveToDB return False.
                        MakingTsFeeGroupCode()
                        ' For any PriceType other than 1, the PriceAir row named by PriAirID is
                        ' loaded and linked to the new price by ID and code; when none loads, a new one is
                        ' saved. SaveToDB returns False when that PriceAir save fails.
                        If lPriceType <> 1 Then
                            Dim objPriAir As New PriceAir()
                            objPriAir.SetService(G_objService)
                            objPriAir.LoadFromDB(lPriAirID)
                            ' Both links are assigned after the load, so they replace whatever
                            ' PriceID and PriceNo the loaded PriceAir held.
                            objPriAir.PriceID = lPriceID
                            objPriAir.PriceNo = strPriceCode
                            If Not objPriAir.SaveToDB() Then
                                strErrorMsg = "更新数据错误!"
                                GoTo ErrorHandle
                            End If
                            objPriAir = Nothing
                        End If
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If
                Case SysObjStatusConstants.cSysObjStatusModify
                    ' GetUpdateSQL appends an access-log statement, so the update and its log
                    ' entry go through one DB_ExecUpdateSQL call.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.cSysObjStatusSaved
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing has changed since the last load or save, so there is nothing to write.
                Case SysObjStatusConstants.cSysObjStatusSaved
                    SaveToDB = True
                ' Reached for cSysObjStatusToDel or any other value. SaveToDB never deletes.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes row lKey, or lPriceID when lKey is omitted, together with its dependent rows. It
    ''' first calls LoadFromDB, which replaces the object's contents with that row: unsaved edits
    ''' are lost, and strFeeGrpCode and lPriceID come from the stored record. On success the object
    ''' ends cleared. A failed load also leaves it cleared, because LoadFromDB clears on failure.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String
        On Error GoTo ErrorHandle

        Delete = False
        If lKey < 0 Then
            lKey = lPriceID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        If G_objService.DB_IsConnect Then
            If LoadFromDB(lKey) Then
                ' TsInputFee rows are removed through their join to TsAutoFee before the TsAutoFee
                ' rows are deleted. That join is how these TsInputFee rows are found from the
                ' price, so swapping the two statements would leave them in place.
                strSQL = "Delete TsInputFee From TsInputFee,TsAutoFee Where TsInputFee.FeeGroupNo=TsAutoFee.FeeGroupNo And TsAutoFee.PriceID= " & CStr(lKey) & vbCrLf
                ' Each statement ends with a line break, and together they form one batch sent by
                ' the single DB_ExecUpdateSQL call below.
                strSQL = strSQL & "Delete TsAutoFee Where PriceID= " & CStr(lKey) & vbCrLf
                strSQL = strSQL & "Delete PriceMain Where PriceID= " & CStr(lKey) & vbCrLf
                strSQL = strSQL & "Delete PriceAir Where PriceID=" & CStr(lKey) & vbCrLf
                strSQL = strSQL & "Delete PriceAirVoy Where PriceID=" & CStr(lKey) & vbCrLf
                strSQL = strSQL & "Delete PricePort Where PriceID=" & CStr(lKey) & vbCrLf
                ' Uses the strFeeGrpCode just read by LoadFromDB. This removes TsInputFee rows
                ' tied to the price's own fee group rather than to a TsAutoFee row.
                strSQL = strSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "'" & vbCrLf
                ' Appends an access-log entry with code 7001 and the label text passed beside it.
                ' GetUpdateSQL logs updates with code 7000.
                strSQL = strSQL & GetAccLogSQL(G_objService, lPriceID, 7001, "删除", "", "", "", "", 0D, -1, "", "")
                ' DeleteOther issues the PriceCon deletes only after the batch below has run. It
                ' reads lPriceID, which LoadFromDB has just set to lKey.
            Else
                Delete = False
                strErrorMsg = "装载数据错误!"
                Exit Function
            End If
            ' If the batch fails, DeleteOther does not run, ClearData is skipped, and the object
            ' still holds the loaded row with status Saved.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                DeleteOther()
                ' Set to New here, and ClearData below sets it again along with every field,
                ' leaving lPriceID at -1.
                lObjStatus = SysObjStatusConstants.cSysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ClearData()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Selects the row by key and copies each column into its field: numbers through SB_MyVal,
    ''' strings through SB_MyTrim and dates through DB_MyDate. When no row matches it returns False
    ''' and leaves the fields unchanged. It sets neither lPriceID nor lObjStatus; LoadFromDB does
    ''' that. Although lKey is ByRef, it is only read.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        Dim rdoPrice As ADODB.Recordset
        On Error GoTo ErrorHandle

        ' The key is an Integer converted by CStr, so the WHERE clause receives only digits and an
        ' optional minus sign.
        rdoPrice = G_objService.DB_ExecSelectSQL("Select * From PriceMain Where PriceID = " & CStr(lKey), False)
        If rdoPrice.EOF Then
            LoadDataFromDB = False
        Else
            LoadDataFromDB = True

            lPriAirID = G_objService.SB_MyVal(rdoPrice.Fields("PriAirID").Value)
            lPriceType = G_objService.SB_MyVal(rdoPrice.Fields("PriceType").Value)
            lAirSeaType = G_objService.SB_MyVal(rdoPrice.Fields("AirSeaType").Value)
            lImExType = G_objService.SB_MyVal(rdoPrice.Fields("ImExType").Value)
            lTransModeType = G_objService.SB_MyVal(rdoPrice.Fields("TransModeType").Value)
            lWholePartType = G_objService.SB_MyVal(rdoPrice.Fields("WholePartType").Value)
            strLoadingPortNo = G_objService.SB_MyTrim(rdoPrice.Fields("LoadingPortNo").Value)
            strDepartmentNo = G_objService.SB_MyTrim(rdoPrice.Fields("DepartmentNo").Value)
            strMakingPersonNo = G_objService.SB_MyTrim(rdoPrice.Fields("MakingPersonNo").Value)
            dtMakingDate = G_objService.DB_MyDate(rdoPrice.Fields("MakingDate").Value)
            dtValidFromDate = G_objService.DB_MyDate(rdoPrice.Fields("ValidFromDate").Value)
            dtValidToDate = G_objService.DB_MyDate(rdoPrice.Fields("ValidToDate").Value)
            strLinerNo = G_objService.SB_MyTrim(rdoPrice.Fields("LinerNo").Value)
            strCarrierNo = G_objService.SB_MyTrim(rdoPrice.Fields("CarrierNo").Value)
            strOrderAgentNo = G_objService.SB_MyTrim(rdoPrice.Fields("OrderAgentNo").Value)
            strPortRegion = G_objService.SB_MyTrim(rdoPrice.Fields("PortRegion").Value)
            strOperateNote = G_objService.SB_MyTrim(rdoPrice.Fields("OperateNote").Value)
            strPayNote = G_objService.SB_MyTrim(rdoPrice.Fields("PayNote").Value)
            strPriceNote = G_objService.SB_MyTrim(rdoPrice.Fields("PriceNote").Value)
            strAllPortNos = G_objService.SB_MyTrim(rdoPrice.Fields("AllPortNos").Value)
            strAllPortNames = G_objService.SB_MyTrim(rdoPrice.Fields("AllPortNames").Value)
            strFeeGrpCode = G_objService.SB_MyTrim(rdoPrice.Fields("FeeGrpCode").Value)
            strPriceCode = G_objService.SB_MyTrim(rdoPrice.Fields("PriceCode").Value)
            strDeliveryPortNo = G_objService.SB_MyTrim(rdoPrice.Fields("DeliveryPortNo").Value)
            strAllVoys = G_objService.SB_MyTrim(rdoPrice.Fields("AllVoys").Value)
            strAllRelatePortNos = G_objService.SB_MyTrim(rdoPrice.Fields("AllRelatePortNos").Value)
            strAllCountryNos = G_objService.SB_MyTrim(rdoPrice.Fields("AllCountryNos").Value)
            lDefCurrType = G_objService.SB_MyVal(rdoPrice.Fields("DefCurrType").Value)
            lDefAccType = G_objService.SB_MyVal(rdoPrice.Fields("DefAccType").Value)
            lDefCdtDbtType = G_objService.SB_MyVal(rdoPrice.Fields("DefCdtDbtType").Value)
            lDefObjType = G_objService.SB_MyVal(rdoPrice.Fields("DefObjType").Value)
            dtMainSearchDate = G_objService.DB_MyDate(rdoPrice.Fields("MainSearchDate").Value)
            lIATAType = G_objService.SB_MyVal(rdoPrice.Fields("IATAType").Value)
            lETDWeekType = G_objService.SB_MyVal(rdoPrice.Fields("ETDWeekType").Value)
            lCutWeekType = G_objService.SB_MyVal(rdoPrice.Fields("CutWeekType").Value)
            lVoyDay = G_objService.SB_MyVal(rdoPrice.Fields("VoyDay").Value)
            strDisChargePortNo = G_objService.SB_MyTrim(rdoPrice.Fields("DisChargePortNo").Value)
            strTerminal = G_objService.SB_MyTrim(rdoPrice.Fields("Terminal").Value)
            dtLatestDate = G_objService.DB_MyDate(rdoPrice.Fields("LatestDate").Value)
            strLatestPersonNo = G_objService.SB_MyTrim(rdoPrice.Fields("LatestPersonNo").Value)
            lDirectFlag = G_objService.SB_MyVal(rdoPrice.Fields("DirectFlag").Value)
            lYSFlag = G_objService.SB_MyVal(rdoPrice.Fields("YSFlag").Value)
            strConfirmPersonNo = G_objService.SB_MyTrim(rdoPrice.Fields("ConfirmPersonNo").Value)
            strETDWeekTypeNote = G_objService.SB_MyTrim(rdoPrice.Fields("ETDWeekTypeNote").Value)
            lDeliveryOKFlag = G_objService.SB_MyVal(rdoPrice.Fields("DeliveryOKFlag").Value)
            lLinerOKFlag = G_objService.SB_MyVal(rdoPrice.Fields("LinerOKFlag").Value)
            lCarrierOKFlag = G_objService.SB_MyVal(rdoPrice.Fields("CarrierOKFlag").Value)
            strShopNote = G_objService.SB_MyTrim(rdoPrice.Fields("ShopNote").Value)
            strBookingNote = G_objService.SB_MyTrim(rdoPrice.Fields("BookingNote").Value)
            strPortRegionNo = G_objService.SB_MyTrim(rdoPrice.Fields("PortRegionNo").Value)
            lPriceStatus = G_objService.SB_MyVal(rdoPrice.Fields("PriceStatus").Value)
            lBookStatus = G_objService.SB_MyVal(rdoPrice.Fields("BookStatus").Value)
            strDeliveryOKFlagNote = G_objService.SB_MyTrim(rdoPrice.Fields("DeliveryOKFlagNote").Value)
            strCarrierOKFlagNote = G_objService.SB_MyTrim(rdoPrice.Fields("CarrierOKFlagNote").Value)
            strCityNo = G_objService.SB_MyTrim(rdoPrice.Fields("CityNo").Value)
            strDoorName = G_objService.SB_MyTrim(rdoPrice.Fields("DoorName").Value)
            strContainerType = G_objService.SB_MyTrim(rdoPrice.Fields("ContainerType").Value)
        End If
        ' The recordset is closed on both the found and not-found paths before returning.
        rdoPrice.Close()
        Exit Function
ErrorHandle:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' On the error path the recordset may be Nothing, when the select itself failed, or
        ' already closed. Both cases are checked before calling Close.
        If Not rdoPrice Is Nothing AndAlso rdoPrice.State <> ADODB.ObjectStateEnum.adStateClosed Then rdoPrice.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column from the fields, not just the changed ones,
    ''' followed on a new line by an access-log statement. Numbers go in bare through CStr, strings
    ''' are quoted after SB_FormatSQLString, and dates are quoted as yyyy-MM-dd HH:mm:ss. Example:
    ''' lPriceID 42 and a cleared ValidToDate give ValidToDate='1900-01-01 00:00:00', then Where
    ''' PriceID=42, then the log SQL.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update PriceMain Set "
        strSQL = strSQL & "PriAirID=" & CStr(lPriAirID) & ","
        strSQL = strSQL & "PriceType=" & CStr(lPriceType) & ","
        strSQL = strSQL & "AirSeaType=" & CStr(lAirSeaType) & ","
        strSQL = strSQL & "ImExType=" & CStr(lImExType) & ","
        strSQL = strSQL & "TransModeType=" & CStr(lTransModeType) & ","
        strSQL = strSQL & "WholePartType=" & CStr(lWholePartType) & ","
        strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "PortRegion='" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "OperateNote='" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSQL = strSQL & "PayNote='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "PriceNote='" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "FeeGrpCode='" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "',"
        strSQL = strSQL & "AllPortNos='" & G_objService.SB_FormatSQLString(strAllPortNos) & "',"
        strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "AllVoys='" & G_objService.SB_FormatSQLString(strAllVoys) & "',"
        strSQL = strSQL & "AllPortNames='" & G_objService.SB_FormatSQLString(strAllPortNames) & "',"
        strSQL = strSQL & "PriceCode='" & G_objService.SB_FormatSQLString(strPriceCode) & "',"
        strSQL = strSQL & "AllRelatePortNos='" & G_objService.SB_FormatSQLString(strAllRelatePortNos) & "',"
        strSQL = strSQL & "AllCountryNos='" & G_objService.SB_FormatSQLString(strAllCountryNos) & "',"
        strSQL = strSQL & "DefCurrType=" & CStr(lDefCurrType) & ","
        strSQL = strSQL & "DefAccType=" & CStr(lDefAccType) & ","
        strSQL = strSQL & "DefCdtDbtType=" & CStr(lDefCdtDbtType) & ","
        strSQL = strSQL & "DefObjType=" & CStr(lDefObjType) & ","
        strSQL = strSQL & "MainSearchDate='" & Format(dtMainSearchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "IATAType=" & CStr(lIATAType) & ","
        strSQL = strSQL & "ETDWeekType=" & CStr(lETDWeekType) & ","
        strSQL = strSQL & "CutWeekType=" & CStr(lCutWeekType) & ","
        strSQL = strSQL & "VoyDay=" & CStr(lVoyDay) & ","
        strSQL = strSQL & "DisChargePortNo='" & G_objService.SB_FormatSQLString(strDisChargePortNo) & "',"
        strSQL = strSQL & "Terminal='" & G_objService.SB_FormatSQLString(strTerminal) & "',"
        strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "DirectFlag=" & CStr(lDirectFlag) & ","
        strSQL = strSQL & "YSFlag=" & CStr(lYSFlag) & ","
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "ETDWeekTypeNote='" & G_objService.SB_FormatSQLString(strETDWeekTypeNote) & "',"
        strSQL = strSQL & "DeliveryOKFlag=" & CStr(lDeliveryOKFlag) & ","
        strSQL = strSQL & "LinerOKFlag=" & CStr(lLinerOKFlag) & ","
        strSQL = strSQL & "CarrierOKFlag=" & CStr(lCarrierOKFlag) & ","
        strSQL = strSQL & "ShopNote='" & G_objService.SB_FormatSQLString(strShopNote) & "',"
        strSQL = strSQL & "BookingNote='" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        strSQL = strSQL & "PortRegionNo='" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & "PriceStatus=" & CStr(lPriceStatus) & ","
        strSQL = strSQL & "BookStatus=" & CStr(lBookStatus) & ","
        strSQL = strSQL & "DeliveryOKFlagNote='" & G_objService.SB_FormatSQLString(strDeliveryOKFlagNote) & "',"
        strSQL = strSQL & "CarrierOKFlagNote='" & G_objService.SB_FormatSQLString(strCarrierOKFlagNote) & "',"
        strSQL = strSQL & "CityNo='" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSQL = strSQL & "ContainerType='" & G_objService.SB_FormatSQLString(strContainerType) & "',"
        ' The last assignment has no trailing comma. A column added after it needs a comma added
        ' to this line.
        strSQL = strSQL & "DoorName='" & G_objService.SB_FormatSQLString(strDoorName) & "'"
        strSQL = strSQL & " Where PriceID=" & CStr(lPriceID)
        GetUpdateSQL = strSQL & vbCrLf & GetAccLogSQL(G_objService, lPriceID, 7000, "修改", "", "", "", "", 0D, -1, "", "")
    End Function

    ''' <summary>
    ''' Builds an INSERT whose column list and value list follow the same order, so a new column
    ''' must be added at matching positions in both lists. PriceID is left out; SaveToDB gets the
    ''' new key from DB_GetInsertID. Unlike GetUpdateSQL, it appends no access-log statement.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into PriceMain ("
        strSQL = strSQL & "PriAirID,"
        strSQL = strSQL & "PriceType,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "TransModeType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "LoadingPortNo,"
        ' DeliveryPortNo follows LoadingPortNo here, unlike in GetUpdateSQL. Only its pairing with
        ' the value list matters.
        strSQL = strSQL & "DeliveryPortNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "ValidFromDate,"
        strSQL = strSQL & "ValidToDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "PortRegion,"
        strSQL = strSQL & "OperateNote,"
        strSQL = strSQL & "PayNote,"
        strSQL = strSQL & "PriceNote,"
        strSQL = strSQL & "FeeGrpCode,"
        strSQL = strSQL & "AllPortNos,"
        strSQL = strSQL & "AllVoys,"
        strSQL = strSQL & "AllPortNames,"
        strSQL = strSQL & "PriceCode,"
        strSQL = strSQL & "AllRelatePortNos,"
        strSQL = strSQL & "AllCountryNos,"
        strSQL = strSQL & "DefCurrType,"
        strSQL = strSQL & "DefAccType,"
        strSQL = strSQL & "DefCdtDbtType,"
        strSQL = strSQL & "DefObjType,"
        strSQL = strSQL & "MainSearchDate,"
        strSQL = strSQL & "IATAType,"
        strSQL = strSQL & "ETDWeekType,"
        strSQL = strSQL & "CutWeekType,"
        strSQL = strSQL & "VoyDay,"
        strSQL = strSQL & "DisChargePortNo,"
        strSQL = strSQL & "Terminal,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "DirectFlag,"
        strSQL = strSQL & "YSFlag,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "ETDWeekTypeNote,"
        strSQL = strSQL & "DeliveryOKFlag,"
        strSQL = strSQL & "LinerOKFlag,"
        strSQL = strSQL & "CarrierOKFlag,"
        strSQL = strSQL & "ShopNote,"
        strSQL = strSQL & "BookingNote,"
        strSQL = strSQL & "PortRegionNo,"
        strSQL = strSQL & "PriceStatus,"
        strSQL = strSQL & "BookStatus,"
        strSQL = strSQL & "DeliveryOKFlagNote,"
        strSQL = strSQL & "CarrierOKFlagNote,"
        strSQL = strSQL & "CityNo,"
        strSQL = strSQL & "DoorName,"
        strSQL = strSQL & "ContainerType"
        ' The values start here, in the same order as the column names above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & CStr(lPriAirID) & ","
        strSQL = strSQL & CStr(lPriceType) & ","
        strSQL = strSQL & CStr(lAirSeaType) & ","
        strSQL = strSQL & CStr(lImExType) & ","
        strSQL = strSQL & CStr(lTransModeType) & ","
        strSQL = strSQL & CStr(lWholePartType) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegion) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeGrpCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllPortNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllVoys) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllPortNames) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllRelatePortNos) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAllCountryNos) & "',"
        strSQL = strSQL & CStr(lDefCurrType) & ","
        strSQL = strSQL & CStr(lDefAccType) & ","
        strSQL = strSQL & CStr(lDefCdtDbtType) & ","
        strSQL = strSQL & CStr(lDefObjType) & ","
        strSQL = strSQL & "'" & Format(dtMainSearchDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & CStr(lIATAType) & ","
        strSQL = strSQL & CStr(lETDWeekType) & ","
        strSQL = strSQL & CStr(lCutWeekType) & ","
        strSQL = strSQL & CStr(lVoyDay) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDisChargePortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTerminal) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & CStr(lDirectFlag) & ","
        strSQL = strSQL & CStr(lYSFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strETDWeekTypeNote) & "',"
        strSQL = strSQL & CStr(lDeliveryOKFlag) & ","
        strSQL = strSQL & CStr(lLinerOKFlag) & ","
        strSQL = strSQL & CStr(lCarrierOKFlag) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShopNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPortRegionNo) & "',"
        strSQL = strSQL & CStr(lPriceStatus) & ","
        strSQL = strSQL & CStr(lBookStatus) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryOKFlagNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierOKFlagNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDoorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(ContainerType) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every data field and makes the object New, with lPriceID and lPriAirID at -1, the
    ''' value the key checks treat as having no key. Dates become 1900-01-01, which the SQL builders
    ''' would write as '1900-01-01 00:00:00'. strErrorMsg is kept. The constructor calls this, and
    ''' so do LoadFromDB on failure and Delete on success.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.cSysObjStatusNew
        lPriceID = -1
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
        dtMakingDate = CDate("1900-01-01")
        dtValidFromDate = CDate("1900-01-01")
        dtValidToDate = CDate("1900-01-01")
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
        dtMainSearchDate = CDate("1900-01-01")
        lIATAType = 0
        lETDWeekType = 0
        lCutWeekType = 0
        lVoyDay = 0
        strDisChargePortNo = ""
        strTerminal = ""
        dtLatestDate = CDate("1900-01-01")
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
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Saved changes, and it changes to Modify. New must stay New so that SaveToDB still
    ''' inserts, Modify is already pending, and ToDel is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.cSysObjStatusNew
                ' Nothing Can not Change 
            Case SysConst.SysObjStatusConstants.cSysObjStatusModify
                ' Nothing Can not Change 
            Case SysConst.SysObjStatusConstants.cSysObjStatusSaved
                lObjStatus = SysConst.SysObjStatusConstants.cSysObjStatusModify
            Case SysConst.SysObjStatusConstants.cSysObjStatusToDel
        End Select
    End Sub

    ''' <summary>
    ''' Saves an empty PriceAir row and takes its key into lPriAirID. If that save fails, lPriAirID
    ''' keeps its old value. ChangeObjStatus is not called, so this object's status does not change.
    ''' </summary>
    Private Sub PreInsert()
        Dim objPriAir As PriceAir
        objPriAir = New PriceAir
        objPriAir.SetService(g_objService)

        objPriAir.ObjStatus = SysObjStatusConstants.cSysObjStatusNew
        objPriAir.ClearData(False)
        If objPriAir.SaveToDB Then
            lPriAirID = objPriAir.PriAirID
        End If
    End Sub

    ''' <summary>
    ''' Removes the PriceCon rows of lPriceID one at a time through PriceCon.Delete, after the main
    ''' delete batch has run. The IDs are gathered into a comma list and the recordset is closed
    ''' before any delete runs. Example: rows 5 and 9 give "5,9,", which is trimmed to "5,9" with a
    ''' count of 2, followed by Delete(5) and then Delete(9). Delete's own result depends only on
    ''' the main batch.
    ''' </summary>
    Private Sub DeleteOther()
        Dim i As Integer
        Dim strLine As String
        Dim objPriCon As PriceCon
        Dim rsTemp As ADODB.Recordset
        Dim strSql As String
        Dim strPriConIDs As String

        strSql = ""
        objPriCon = New PriceCon
        strPriConIDs = ""

        objPriCon.SetService(g_objService)
        rsTemp = g_objService.DB_ExecSelectSQL("Select PriConID From PriceCon Where PriceID=" & CStr(lPriceID), False)
        Do While Not rsTemp.EOF
            strPriConIDs = strPriConIDs & rsTemp.Fields("PriConID").Value & ","
            rsTemp.MoveNext()
        Loop
        rsTemp.Close()
        ' Skips the loop when no PriceCon row exists. This also keeps Left from being given a
        ' length of -1.
        If strPriConIDs <> "" Then
            strPriConIDs = Left(strPriConIDs, Len(strPriConIDs) - 1)
            For i = 1 To g_objService.SB_SeperateGetCount(strPriConIDs, ",")
                objPriCon.Delete(Val(g_objService.SB_SeperateGetItem(strPriConIDs, i, ",")))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Builds the code from lPriceID through GetFeeGroupNo, so it needs the key that a successful
    ''' insert has just set. It updates only the FeeGrpCode column and throws on failure, which
    ''' SaveToDB's On Error turns into a False return.
    ''' </summary>
    Private Sub MakingTsFeeGroupCode()
        strFeeGrpCode = GetFeeGroupNo(0, lPriceID)
        If Not g_objService.DB_ExecUpdateSQL("Update PriceMain Set FeeGrpCode='" + g_objService.SB_FormatSQLString(strFeeGrpCode) + "' Where PriceID = " + CStr(lPriceID), False) Then
            Throw New Exception("更新数据错误!")
        End If
    End Sub

    ''' <summary>
    ''' Generates a price code only when none is set. An empty result from FL_GenerateFlowNo leaves
    ''' strPriceCode empty, and the insert goes ahead with it.
    ''' </summary>
    Private Sub SetFlowNo()
        If strPriceCode = "" Then
            Dim strFlowNo As String
            strFlowNo = G_objService.FL_GenerateFlowNo(110, "")
            If strFlowNo <> "" Then strPriceCode = strFlowNo
        End If
    End Sub

End Class
