' Holds one SvcReport table row in private fields behind change-tracking properties, and moves
' that row to and from the database through the SysServer held in G_objService. Each column
' property except ReportID calls ChangeObjStatus when its value really changes, so an object read
' by LoadFromDB (status Copied) becomes Modified on its first edit, while a cleared or copied
' object stays New. SaveToDB then chooses INSERT, UPDATE or no write from that status alone. It
' builds the SQL text in GetInsertSQL or GetUpdateSQL from the same fields that LoadDataFromDB
' fills and ClearData resets. G_objService must hold a connected server, which SetService assigns
' only when DB_IsConnect is True. Failures come back as False, with text placed in ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
Imports ADODB

''' <summary>
''' The class keeps no copy of the row as last read, so lObjStatus is the only record of whether the
''' fields differ from the database. Code that writes the private fields directly, as LoadDataFromDB
''' and ClearData do, bypasses ChangeObjStatus and must set that status itself.
''' </summary>
Public Class SvcReport
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Decides what SaveToDB does: New inserts, Modified updates, Copied succeeds without writing,
    ''' and any other value, such as Empty, is rejected with an error. The constructor leaves it New
    ''' through ClearData.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' No method here clears this text. A method either assigns one of its fixed messages,
    ''' replacing earlier text, or keeps what is there and appends ErrorToString() in its handler,
    ''' so text can build up across several failed calls on the same object.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' A fresh instance is a cleared one: status New, ReportID -1 and every field at its ClearData
    ''' default, so its first SaveToDB is an INSERT.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the server only when DB_IsConnect is already True. Otherwise G_objService keeps
    ''' whatever it held before and False is returned, so a caller should check the result before
    ''' LoadFromDB, SaveToDB or Delete. The parameter is never reassigned, so ByRef changes nothing
    ''' for the caller.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A server that is not yet connected has to be connected by the caller before being handed
        ' in again, because this method does not attempt a connection.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Unlike the column properties, this setter neither validates the value nor goes through
    ''' ChangeObjStatus. A caller can set Copied so that SaveToDB skips writing, or set Modified to
    ''' force an UPDATE against the current ReportID.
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
    ' ---------------------------------------------------------------------
    ' Property Name: ErrorMessage
    ' ---------------------------------------------------------------------
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns the stored text as it is; reading it does not reset it, so a caller who
            ' wants only the latest failure must compare with an earlier reading.
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Key of the row this object mirrors, or -1 when there is none. LoadFromDB, CopyFromDB and
    ''' Delete fall back to it when called without a key, and GetUpdateSQL puts it in its Where
    ''' clause.
    ''' </summary>
    Private lReportID As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: ReportID
    ' Description: ReportID
    ' ---------------------------------------------------------------------
    Public Property ReportID() As Integer
        Get
            ReportID = lReportID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the key changes neither the status nor the fields. After ReportID = 7 on a
            ' Modified object, SaveToDB writes the current fields over row 7. On a Copied object
            ' nothing is written until some column property changes.
            lReportID = Value
        End Set
    End Property
    ''' <summary>
    ''' String column, loaded through SB_MyTrim and written inside single quotes after
    ''' SB_FormatSQLString; ClearData resets it to an empty string. The other String columns below
    ''' follow this same path.
    ''' </summary>
    Private strWWLNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: WWLNO
    ' Description: WWLNO
    ' ---------------------------------------------------------------------
    Public Property WWLNO() As String
        Get
            WWLNO = strWWLNO
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal. Assigning Nothing while the
            ' field holds "" is therefore no change: the field still holds "" and the status is
            ' left alone.
            If strWWLNO <> Value Then
                strWWLNO = Value
                ' Only a Copied object moves to Modified here. A New object stays New, so its
                ' first save is still an INSERT even after many edits.
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column with the same load, save and reset path as WWLNO. Nothing in this class looks
    ''' rows up by it; every lookup uses ReportID.
    ''' </summary>
    Private strPONO As String

    ' ---------------------------------------------------------------------
    ' Property Name: PONO
    ' Description: PONO
    ' ---------------------------------------------------------------------
    Public Property PONO() As String
        Get
            PONO = strPONO
        End Get
        Set(ByVal Value As String)
            ' The assignment and the status change happen only when the text differs, so setting
            ' the same PONO twice leaves a Copied object Copied.
            If strPONO <> Value Then
                strPONO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. This class runs no lookup or uniqueness check on it, so two objects can save
    ''' the same value unless the table refuses it.
    ''' </summary>
    Private strShipmentNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: ShipmentNO
    ' Description: ShipmentNO
    ' ---------------------------------------------------------------------
    Public Property ShipmentNO() As String
        Get
            ShipmentNO = strShipmentNO
        End Get
        Set(ByVal Value As String)
            If strShipmentNO <> Value Then
                strShipmentNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, reset to "" by ClearData and saved as a quoted literal in both the INSERT and
    ''' the UPDATE.
    ''' </summary>
    Private strDNNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: DNNO
    ' Description: DNNO
    ' ---------------------------------------------------------------------
    Public Property DNNO() As String
        Get
            DNNO = strDNNO
        End Get
        Set(ByVal Value As String)
            If strDNNO <> Value Then
                strDNNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code read through SB_MyVal and written into SQL as a bare number. ClearData sets -1
    ''' rather than 0, so an object that was never assigned stores -1 and keeps it apart from a real
    ''' 0.
    ''' </summary>
    Private lShipmentType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: ShipmentType
    ' Description: ShipmentType
    ' ---------------------------------------------------------------------
    Public Property ShipmentType() As Integer
        Get
            ShipmentType = lShipmentType
        End Get
        Set(ByVal Value As Integer)
            ' Integer comparison: assigning -1 to a freshly cleared object is not a change, so the
            ' status stays as it was.
            If lShipmentType <> Value Then
                lShipmentType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code with the same -1 default. When it was never set, the UPDATE carries the text
    ''' "ShipmentModelType =-1,".
    ''' </summary>
    Private lShipmentModelType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: ShipmentModelType
    ' Description: ShipmentModelType
    ' ---------------------------------------------------------------------
    Public Property ShipmentModelType() As Integer
        Get
            ShipmentModelType = lShipmentModelType
        End Get
        Set(ByVal Value As Integer)
            If lShipmentModelType <> Value Then
                lShipmentModelType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code, -1 after ClearData. The setter enforces no range, so any Integer, negative
    ''' values included, reaches the database unchanged.
    ''' </summary>
    Private lBLType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: BLType
    ' Description: BLType
    ' ---------------------------------------------------------------------
    Public Property BLType() As Integer
        Get
            BLType = lBLType
        End Get
        Set(ByVal Value As Integer)
            If lBLType <> Value Then
                lBLType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code handled like BLType: bare number in SQL, -1 when cleared, and no check on the
    ''' value that is assigned.
    ''' </summary>
    Private lIncotermType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: IncotermType
    ' Description: IncotermType
    ' ---------------------------------------------------------------------
    Public Property IncotermType() As Integer
        Get
            IncotermType = lIncotermType
        End Get
        Set(ByVal Value As Integer)
            If lIncotermType <> Value Then
                lIncotermType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. It is separate from the Integer COOFlag below, and this class never keeps the
    ''' two consistent with each other.
    ''' </summary>
    Private strCOONO As String

    ' ---------------------------------------------------------------------
    ' Property Name: COONO
    ' Description: COONO
    ' ---------------------------------------------------------------------
    Public Property COONO() As String
        Get
            COONO = strCOONO
        End Get
        Set(ByVal Value As String)
            If strCOONO <> Value Then
                strCOONO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column kept apart from CarrierNO; each property maps to its own table column, and
    ''' nothing here copies one into the other.
    ''' </summary>
    Private strCarrier As String

    ' ---------------------------------------------------------------------
    ' Property Name: Carrier
    ' Description: Carrier
    ' ---------------------------------------------------------------------
    Public Property Carrier() As String
        Get
            Carrier = strCarrier
        End Get
        Set(ByVal Value As String)
            If strCarrier <> Value Then
                strCarrier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code stored beside the String field RG. This class never derives one from the other,
    ''' so they can disagree.
    ''' </summary>
    Private lRGType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: RGType
    ' Description: RGType
    ' ---------------------------------------------------------------------
    Public Property RGType() As Integer
        Get
            RGType = lRGType
        End Get
        Set(ByVal Value As Integer)
            If lRGType <> Value Then
                lRGType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, trimmed on load through SB_MyTrim and quoted on save.
    ''' </summary>
    Private strPOL As String

    ' ---------------------------------------------------------------------
    ' Property Name: POL
    ' Description: POL
    ' ---------------------------------------------------------------------
    Public Property POL() As String
        Get
            POL = strPOL
        End Get
        Set(ByVal Value As String)
            If strPOL <> Value Then
                strPOL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column independent of POL. No equality or ordering check runs between the two.
    ''' </summary>
    Private strPOD As String

    ' ---------------------------------------------------------------------
    ' Property Name: POD
    ' Description: POD
    ' ---------------------------------------------------------------------
    Public Property POD() As String
        Get
            POD = strPOD
        End Get
        Set(ByVal Value As String)
            If strPOD <> Value Then
                strPOD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column read through DB_MyDate and written with the pattern yyyy-MM-dd HH:mm:ss.
    ''' ClearData sets 1900-01-01, which is saved as the text '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtRETD As Date

    ' ---------------------------------------------------------------------
    ' Property Name: RETD
    ' Description: RETD
    ' ---------------------------------------------------------------------
    Public Property RETD() As Date
        Get
            RETD = dtRETD
        End Get
        Set(ByVal Value As Date)
            ' Date equality compares the full value including the time, so changing only the time
            ' of day still marks a Copied object Modified.
            If dtRETD <> Value Then
                dtRETD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the 1900-01-01 reset value. RETD and RETA are never compared with each
    ''' other here, so either may be the later one.
    ''' </summary>
    Private dtRETA As Date

    ' ---------------------------------------------------------------------
    ' Property Name: RETA
    ' Description: RETA
    ' ---------------------------------------------------------------------
    Public Property RETA() As Date
        Get
            RETA = dtRETA
        End Get
        Set(ByVal Value As Date)
            If dtRETA <> Value Then
                dtRETA = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer code, -1 after ClearData and written unquoted. The field and the column keep the
    ''' spelling ComodityType, which the Fields lookup needs exactly.
    ''' </summary>
    Private lComodityType As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: ComodityType
    ' Description: ComodityType
    ' ---------------------------------------------------------------------
    Public Property ComodityType() As Integer
        Get
            ComodityType = lComodityType
        End Get
        Set(ByVal Value As Integer)
            If lComodityType <> Value Then
                lComodityType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. The field, the property and the column name all use this spelling, and
    ''' renaming one without the others breaks the Fields lookup in LoadDataFromDB or the column
    ''' lists in the SQL builders.
    ''' </summary>
    Private strDGClassfication As String

    ' ---------------------------------------------------------------------
    ' Property Name: DGClassfication
    ' Description: DGClassfication
    ' ---------------------------------------------------------------------
    Public Property DGClassfication() As String
        Get
            DGClassfication = strDGClassfication
        End Get
        Set(ByVal Value As String)
            If strDGClassfication <> Value Then
                strDGClassfication = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column saved through SB_FormatSQLString inside quotes, like the other text fields.
    ''' </summary>
    Private strUNCode As String

    ' ---------------------------------------------------------------------
    ' Property Name: UNCode
    ' Description: UNCode
    ' ---------------------------------------------------------------------
    Public Property UNCode() As String
        Get
            UNCode = strUNCode
        End Get
        Set(ByVal Value As String)
            If strUNCode <> Value Then
                strUNCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. No check here ties it to ContainerAmount or ContainerNO.
    ''' </summary>
    Private strContainerType As String

    ' ---------------------------------------------------------------------
    ' Property Name: ContainerType
    ' Description: ContainerType
    ' ---------------------------------------------------------------------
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
    ''' <summary>
    ''' Decimal column read through SB_MyVal and appended to SQL without quotes. ClearData sets 0
    ''' here, unlike the Integer codes, which use -1.
    ''' </summary>
    Private cContainerAmount As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: ContainerAmount
    ' Description: ContainerAmount
    ' ---------------------------------------------------------------------
    Public Property ContainerAmount() As Decimal
        Get
            ContainerAmount = cContainerAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores scale. Changing 1.0 to 1.00 is not a change: the field
            ' keeps 1.0 and the status stays as it was.
            If cContainerAmount <> Value Then
                cContainerAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column defaulting to 0. It is separate from BookingQuantity, and the two are never
    ''' compared.
    ''' </summary>
    Private cQuantity As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: Quantity
    ' Description: Quantity
    ' ---------------------------------------------------------------------
    Public Property Quantity() As Decimal
        Get
            Quantity = cQuantity
        End Get
        Set(ByVal Value As Decimal)
            If cQuantity <> Value Then
                cQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column defaulting to 0 and written as a bare number.
    ''' </summary>
    Private cGW As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: GW
    ' Description: GW
    ' ---------------------------------------------------------------------
    Public Property GW() As Decimal
        Get
            GW = cGW
        End Get
        Set(ByVal Value As Decimal)
            If cGW <> Value Then
                cGW = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column defaulting to 0. GW and NW are not checked against each other, so NW may
    ''' exceed GW as far as this class is concerned.
    ''' </summary>
    Private cNW As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: NW
    ' Description: NW
    ' ---------------------------------------------------------------------
    Public Property NW() As Decimal
        Get
            NW = cNW
        End Get
        Set(ByVal Value As Decimal)
            If cNW <> Value Then
                cNW = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column, 0 after ClearData and appended unquoted to both statements.
    ''' </summary>
    Private cVolume As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: Volume
    ' Description: Volume
    ' ---------------------------------------------------------------------
    Public Property Volume() As Decimal
        Get
            Volume = cVolume
        End Get
        Set(ByVal Value As Decimal)
            If cVolume <> Value Then
                cVolume = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. The 1900-01-01 value that ClearData sets is written like any other date, so the
    ''' table receives that value rather than NULL when the date was never set.
    ''' </summary>
    Private dtCargoReadyDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CargoReadyDate
    ' Description: CargoReadyDate
    ' ---------------------------------------------------------------------
    Public Property CargoReadyDate() As Date
        Get
            CargoReadyDate = dtCargoReadyDate
        End Get
        Set(ByVal Value As Date)
            If dtCargoReadyDate <> Value Then
                dtCargoReadyDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column stored independently of SendBKGDate, BKGDate and BKGConfirmDate; this class
    ''' imposes no order among them.
    ''' </summary>
    Private dtReceiveBKGDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveBKGDate
    ' Description: ReceiveBKGDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveBKGDate() As Date
        Get
            ReceiveBKGDate = dtReceiveBKGDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveBKGDate <> Value Then
                dtReceiveBKGDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. Nothing here fills it automatically on insert, so it holds whatever the caller
    ''' set, or 1900-01-01.
    ''' </summary>
    Private dtInputDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: InputDate
    ' Description: InputDate
    ' ---------------------------------------------------------------------
    Public Property InputDate() As Date
        Get
            InputDate = dtInputDate
        End Get
        Set(ByVal Value As Date)
            If dtInputDate <> Value Then
                dtInputDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column in the fixed yyyy-MM-dd HH:mm:ss pattern. MM is the month and mm the minutes,
    ''' and HH is 24-hour, so a time of 14:05:09 is written as '14:05:09'.
    ''' </summary>
    Private dtSendBKGDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendBKGDate
    ' Description: SendBKGDate
    ' ---------------------------------------------------------------------
    Public Property SendBKGDate() As Date
        Get
            SendBKGDate = dtSendBKGDate
        End Get
        Set(ByVal Value As Date)
            If dtSendBKGDate <> Value Then
                dtSendBKGDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the 1900-01-01 reset value, loaded through DB_MyDate.
    ''' </summary>
    Private dtBKGDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: BKGDate
    ' Description: BKGDate
    ' ---------------------------------------------------------------------
    Public Property BKGDate() As Date
        Get
            BKGDate = dtBKGDate
        End Get
        Set(ByVal Value As Date)
            If dtBKGDate <> Value Then
                dtBKGDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, trimmed on load through SB_MyTrim and quoted on save.
    ''' </summary>
    Private strPort As String

    ' ---------------------------------------------------------------------
    ' Property Name: Port
    ' Description: Port
    ' ---------------------------------------------------------------------
    Public Property Port() As String
        Get
            Port = strPort
        End Get
        Set(ByVal Value As String)
            If strPort <> Value Then
                strPort = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column with the usual empty-string default.
    ''' </summary>
    Private strLane As String

    ' ---------------------------------------------------------------------
    ' Property Name: Lane
    ' Description: Lane
    ' ---------------------------------------------------------------------
    Public Property Lane() As String
        Get
            Lane = strLane
        End Get
        Set(ByVal Value As String)
            If strLane <> Value Then
                strLane = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. Nothing here relates it to Lane or Port.
    ''' </summary>
    Private strVessel As String

    ' ---------------------------------------------------------------------
    ' Property Name: Vessel
    ' Description: Vessel
    ' ---------------------------------------------------------------------
    Public Property Vessel() As String
        Get
            Vessel = strVessel
        End Get
        Set(ByVal Value As String)
            If strVessel <> Value Then
                strVessel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. Only ReportID identifies the row, so this value can repeat across rows as far
    ''' as this class is concerned.
    ''' </summary>
    Private strBookingNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: BookingNO
    ' Description: BookingNO
    ' ---------------------------------------------------------------------
    Public Property BookingNO() As String
        Get
            BookingNO = strBookingNO
        End Get
        Set(ByVal Value As String)
            If strBookingNO <> Value Then
                strBookingNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 when cleared. It is written even when unchanged, because
    ''' GetUpdateSQL sets every column.
    ''' </summary>
    Private dtBKGConfirmDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: BKGConfirmDate
    ' Description: BKGConfirmDate
    ' ---------------------------------------------------------------------
    Public Property BKGConfirmDate() As Date
        Get
            BKGConfirmDate = dtBKGConfirmDate
        End Get
        Set(ByVal Value As Date)
            If dtBKGConfirmDate <> Value Then
                dtBKGConfirmDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column separate from HBLNO.
    ''' </summary>
    Private strBLNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: BLNO
    ' Description: BLNO
    ' ---------------------------------------------------------------------
    Public Property BLNO() As String
        Get
            BLNO = strBLNO
        End Get
        Set(ByVal Value As String)
            If strBLNO <> Value Then
                strBLNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column. It is written on every save alongside BLNO, but the two are independent
    ''' values.
    ''' </summary>
    Private strHBLNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: HBLNO
    ' Description: HBLNO
    ' ---------------------------------------------------------------------
    Public Property HBLNO() As String
        Get
            HBLNO = strHBLNO
        End Get
        Set(ByVal Value As String)
            If strHBLNO <> Value Then
                strHBLNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer flag stored as a bare number. ClearData sets -1, so a cleared object holds neither 0
    ''' nor 1 until a caller sets it.
    ''' </summary>
    Private lPreAlloCheckFlag As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: PreAlloCheckFlag
    ' Description: PreAlloCheckFlag
    ' ---------------------------------------------------------------------
    Public Property PreAlloCheckFlag() As Integer
        Get
            PreAlloCheckFlag = lPreAlloCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lPreAlloCheckFlag <> Value Then
                lPreAlloCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column distinct from CntrLoadDate, EstimateLoadDate and ContainerLoadDate; each has its
    ''' own field and column.
    ''' </summary>
    Private dtEstimatedCntrLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: EstimatedCntrLoadDate
    ' Description: EstimatedCntrLoadDate
    ' ---------------------------------------------------------------------
    Public Property EstimatedCntrLoadDate() As Date
        Get
            EstimatedCntrLoadDate = dtEstimatedCntrLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimatedCntrLoadDate <> Value Then
                dtEstimatedCntrLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. It is separate from ContainerLoadDate and ContraLoadDate below, and none of
    ''' them is filled from another.
    ''' </summary>
    Private dtCntrLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CntrLoadDate
    ' Description: CntrLoadDate
    ' ---------------------------------------------------------------------
    Public Property CntrLoadDate() As Date
        Get
            CntrLoadDate = dtCntrLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtCntrLoadDate <> Value Then
                dtCntrLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column, 0 after ClearData and written unquoted.
    ''' </summary>
    Private cUSDAmount As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: USDAmount
    ' Description: USDAmount
    ' ---------------------------------------------------------------------
    Public Property USDAmount() As Decimal
        Get
            USDAmount = cUSDAmount
        End Get
        Set(ByVal Value As Decimal)
            If cUSDAmount <> Value Then
                cUSDAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer flag, -1 when cleared. Like the other flags it accepts any Integer.
    ''' </summary>
    Private lOFPaidFlag As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: OFPaidFlag
    ' Description: OFPaidFlag
    ' ---------------------------------------------------------------------
    Public Property OFPaidFlag() As Integer
        Get
            OFPaidFlag = lOFPaidFlag
        End Get
        Set(ByVal Value As Integer)
            If lOFPaidFlag <> Value Then
                lOFPaidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the 1900-01-01 reset value.
    ''' </summary>
    Private dtDGSubmitDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: DGSubmitDate
    ' Description: DGSubmitDate
    ' ---------------------------------------------------------------------
    Public Property DGSubmitDate() As Date
        Get
            DGSubmitDate = dtDGSubmitDate
        End Get
        Set(ByVal Value As Date)
            If dtDGSubmitDate <> Value Then
                dtDGSubmitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate field and column from ReceiveCustomsDocs and ReceiveCustomsdocsDate below. All
    ''' three are loaded, cleared and saved on their own.
    ''' </summary>
    Private dtReceiveCustomDocDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveCustomDocDate
    ' Description: ReceiveCustomDocDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveCustomDocDate() As Date
        Get
            ReceiveCustomDocDate = dtReceiveCustomDocDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveCustomDocDate <> Value Then
                dtReceiveCustomDocDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. SOCheckTwoDate is a separate column, and nothing here copies between them.
    ''' </summary>
    Private dtSOCheckDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SOCheckDate
    ' Description: SOCheckDate
    ' ---------------------------------------------------------------------
    Public Property SOCheckDate() As Date
        Get
            SOCheckDate = dtSOCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtSOCheckDate <> Value Then
                dtSOCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, distinct from SendExchangeBLDate.
    ''' </summary>
    Private dtExchangeBLDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ExchangeBLDate
    ' Description: ExchangeBLDate
    ' ---------------------------------------------------------------------
    Public Property ExchangeBLDate() As Date
        Get
            ExchangeBLDate = dtExchangeBLDate
        End Get
        Set(ByVal Value As Date)
            If dtExchangeBLDate <> Value Then
                dtExchangeBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date load and save path.
    ''' </summary>
    Private dtExchangeEquipmentListDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ExchangeEquipmentListDate
    ' Description: ExchangeEquipmentListDate
    ' ---------------------------------------------------------------------
    Public Property ExchangeEquipmentListDate() As Date
        Get
            ExchangeEquipmentListDate = dtExchangeEquipmentListDate
        End Get
        Set(ByVal Value As Date)
            If dtExchangeEquipmentListDate <> Value Then
                dtExchangeEquipmentListDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column separate from EstimatedCntrLoadDate and ActualLoadDate.
    ''' </summary>
    Private dtEstimateLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: EstimateLoadDate
    ' Description: EstimateLoadDate
    ' ---------------------------------------------------------------------
    Public Property EstimateLoadDate() As Date
        Get
            EstimateLoadDate = dtEstimateLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimateLoadDate <> Value Then
                dtEstimateLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 after ClearData.
    ''' </summary>
    Private dtDeliveryPlantDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: DeliveryPlantDate
    ' Description: DeliveryPlantDate
    ' ---------------------------------------------------------------------
    Public Property DeliveryPlantDate() As Date
        Get
            DeliveryPlantDate = dtDeliveryPlantDate
        End Get
        Set(ByVal Value As Date)
            If dtDeliveryPlantDate <> Value Then
                dtDeliveryPlantDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. No check against EstimateLoadDate runs here.
    ''' </summary>
    Private dtActualLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ActualLoadDate
    ' Description: ActualLoadDate
    ' ---------------------------------------------------------------------
    Public Property ActualLoadDate() As Date
        Get
            ActualLoadDate = dtActualLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtActualLoadDate <> Value Then
                dtActualLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual 1900-01-01 default.
    ''' </summary>
    Private dtEnterPortDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: EnterPortDate
    ' Description: EnterPortDate
    ' ---------------------------------------------------------------------
    Public Property EnterPortDate() As Date
        Get
            EnterPortDate = dtEnterPortDate
        End Get
        Set(ByVal Value As Date)
            If dtEnterPortDate <> Value Then
                dtEnterPortDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column read through DB_MyDate.
    ''' </summary>
    Private dtAcceptDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: AcceptDate
    ' Description: AcceptDate
    ' ---------------------------------------------------------------------
    Public Property AcceptDate() As Date
        Get
            AcceptDate = dtAcceptDate
        End Get
        Set(ByVal Value As Date)
            If dtAcceptDate <> Value Then
                dtAcceptDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. It is separate from CntrLoadDate and ContraLoadDate, so a caller must set
    ''' whichever one the table expects.
    ''' </summary>
    Private dtContainerLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ContainerLoadDate
    ' Description: ContainerLoadDate
    ' ---------------------------------------------------------------------
    Public Property ContainerLoadDate() As Date
        Get
            ContainerLoadDate = dtContainerLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtContainerLoadDate <> Value Then
                dtContainerLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, quoted on save like the other remarks. It is separate from Remark,
    ''' DocsRemark, RemarkNote and Note.
    ''' </summary>
    Private strDamageRemark As String

    ' ---------------------------------------------------------------------
    ' Property Name: DamageRemark
    ' Description: DamageRemark
    ' ---------------------------------------------------------------------
    Public Property DamageRemark() As String
        Get
            DamageRemark = strDamageRemark
        End Get
        Set(ByVal Value As String)
            If strDamageRemark <> Value Then
                strDamageRemark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column kept apart from ContainerLoadDate and CntrLoadDate.
    ''' </summary>
    Private dtContraLoadDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ContraLoadDate
    ' Description: ContraLoadDate
    ' ---------------------------------------------------------------------
    Public Property ContraLoadDate() As Date
        Get
            ContraLoadDate = dtContraLoadDate
        End Get
        Set(ByVal Value As Date)
            If dtContraLoadDate <> Value Then
                dtContraLoadDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column with an empty-string default.
    ''' </summary>
    Private strContainerNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: ContainerNO
    ' Description: ContainerNO
    ' ---------------------------------------------------------------------
    Public Property ContainerNO() As String
        Get
            ContainerNO = strContainerNO
        End Get
        Set(ByVal Value As String)
            If strContainerNO <> Value Then
                strContainerNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column despite its name lacking a Date suffix. VB identifiers ignore case, so only the
    ''' spelling beyond capitalisation keeps it apart from ReceiveCustomsdocsDate.
    ''' </summary>
    Private dtReceiveCustomsDocs As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveCustomsDocs
    ' Description: ReceiveCustomsDocs
    ' ---------------------------------------------------------------------
    Public Property ReceiveCustomsDocs() As Date
        Get
            ReceiveCustomsDocs = dtReceiveCustomsDocs
        End Get
        Set(ByVal Value As Date)
            If dtReceiveCustomsDocs <> Value Then
                dtReceiveCustomsDocs = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtCompleteDocsDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CompleteDocsDate
    ' Description: CompleteDocsDate
    ' ---------------------------------------------------------------------
    Public Property CompleteDocsDate() As Date
        Get
            CompleteDocsDate = dtCompleteDocsDate
        End Get
        Set(ByVal Value As Date)
            If dtCompleteDocsDate <> Value Then
                dtCompleteDocsDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. It is separate from CustomsDeclarationDate, and nothing here compares the two.
    ''' </summary>
    Private dtEstimatedCustomsDeclarationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: EstimatedCustomsDeclarationDate
    ' Description: EstimatedCustomsDeclarationDate
    ' ---------------------------------------------------------------------
    Public Property EstimatedCustomsDeclarationDate() As Date
        Get
            EstimatedCustomsDeclarationDate = dtEstimatedCustomsDeclarationDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimatedCustomsDeclarationDate <> Value Then
                dtEstimatedCustomsDeclarationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column written in the yyyy-MM-dd HH:mm:ss pattern.
    ''' </summary>
    Private dtSendCustomsDocsDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendCustomsDocsDate
    ' Description: SendCustomsDocsDate
    ' ---------------------------------------------------------------------
    Public Property SendCustomsDocsDate() As Date
        Get
            SendCustomsDocsDate = dtSendCustomsDocsDate
        End Get
        Set(ByVal Value As Date)
            If dtSendCustomsDocsDate <> Value Then
                dtSendCustomsDocsDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, distinct from ExchangeBLDate.
    ''' </summary>
    Private dtSendExchangeBLDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendExchangeBLDate
    ' Description: SendExchangeBLDate
    ' ---------------------------------------------------------------------
    Public Property SendExchangeBLDate() As Date
        Get
            SendExchangeBLDate = dtSendExchangeBLDate
        End Get
        Set(ByVal Value As Date)
            If dtSendExchangeBLDate <> Value Then
                dtSendExchangeBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from ReceiveCustomsDocs and ReceiveCustomDocDate. Each has its own field, property,
    ''' Fields lookup and SQL entry.
    ''' </summary>
    Private dtReceiveCustomsdocsDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveCustomsdocsDate
    ' Description: ReceiveCustomsdocsDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveCustomsdocsDate() As Date
        Get
            ReceiveCustomsdocsDate = dtReceiveCustomsdocsDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveCustomsdocsDate <> Value Then
                dtReceiveCustomsdocsDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column distinct from ReceiveBLDate and ReceiveBLTwoDate below.
    ''' </summary>
    Private dtBLReceiveDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: BLReceiveDate
    ' Description: BLReceiveDate
    ' ---------------------------------------------------------------------
    Public Property BLReceiveDate() As Date
        Get
            BLReceiveDate = dtBLReceiveDate
        End Get
        Set(ByVal Value As Date)
            If dtBLReceiveDate <> Value Then
                dtBLReceiveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. The spelling ExchangCICDate must match the column name exactly.
    ''' </summary>
    Private dtExchangCICDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ExchangCICDate
    ' Description: ExchangCICDate
    ' ---------------------------------------------------------------------
    Public Property ExchangCICDate() As Date
        Get
            ExchangCICDate = dtExchangCICDate
        End Get
        Set(ByVal Value As Date)
            If dtExchangCICDate <> Value Then
                dtExchangCICDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column despite the name. It is loaded through DB_MyDate and cleared to 1900-01-01.
    ''' </summary>
    Private dtCompleteCIC As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CompleteCIC
    ' Description: CompleteCIC
    ' ---------------------------------------------------------------------
    Public Property CompleteCIC() As Date
        Get
            CompleteCIC = dtCompleteCIC
        End Get
        Set(ByVal Value As Date)
            If dtCompleteCIC <> Value Then
                dtCompleteCIC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column separate from SOCheckDate.
    ''' </summary>
    Private dtSOCheckTwoDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SOCheckTwoDate
    ' Description: SOCheckTwoDate
    ' ---------------------------------------------------------------------
    Public Property SOCheckTwoDate() As Date
        Get
            SOCheckTwoDate = dtSOCheckTwoDate
        End Get
        Set(ByVal Value As Date)
            If dtSOCheckTwoDate <> Value Then
                dtSOCheckTwoDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column with an empty-string default.
    ''' </summary>
    Private strDocsRemark As String

    ' ---------------------------------------------------------------------
    ' Property Name: DocsRemark
    ' Description: DocsRemark
    ' ---------------------------------------------------------------------
    Public Property DocsRemark() As String
        Get
            DocsRemark = strDocsRemark
        End Get
        Set(ByVal Value As String)
            If strDocsRemark <> Value Then
                strDocsRemark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 after ClearData.
    ''' </summary>
    Private dtCheckDocsDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CheckDocsDate
    ' Description: CheckDocsDate
    ' ---------------------------------------------------------------------
    Public Property CheckDocsDate() As Date
        Get
            CheckDocsDate = dtCheckDocsDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDocsDate <> Value Then
                dtCheckDocsDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. The spelling and case used here appear unchanged in every SQL string.
    ''' </summary>
    Private dtQuarantinedeclarationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: QuarantinedeclarationDate
    ' Description: QuarantinedeclarationDate
    ' ---------------------------------------------------------------------
    Public Property QuarantinedeclarationDate() As Date
        Get
            QuarantinedeclarationDate = dtQuarantinedeclarationDate
        End Get
        Set(ByVal Value As Date)
            If dtQuarantinedeclarationDate <> Value Then
                dtQuarantinedeclarationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date path.
    ''' </summary>
    Private dtCustomsclearanceDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CustomsclearanceDate
    ' Description: CustomsclearanceDate
    ' ---------------------------------------------------------------------
    Public Property CustomsclearanceDate() As Date
        Get
            CustomsclearanceDate = dtCustomsclearanceDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomsclearanceDate <> Value Then
                dtCustomsclearanceDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, separate from EstimatedCustomsDeclarationDate and ReDeclarationDate.
    ''' </summary>
    Private dtCustomsDeclarationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CustomsDeclarationDate
    ' Description: CustomsDeclarationDate
    ' ---------------------------------------------------------------------
    Public Property CustomsDeclarationDate() As Date
        Get
            CustomsDeclarationDate = dtCustomsDeclarationDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomsDeclarationDate <> Value Then
                dtCustomsDeclarationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtInformCIQDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: InformCIQDate
    ' Description: InformCIQDate
    ' ---------------------------------------------------------------------
    Public Property InformCIQDate() As Date
        Get
            InformCIQDate = dtInformCIQDate
        End Get
        Set(ByVal Value As Date)
            If dtInformCIQDate <> Value Then
                dtInformCIQDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column separate from CIQCompleteDate further below. Both are stored, and this class
    ''' never syncs them.
    ''' </summary>
    Private dtCompleteCIQDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CompleteCIQDate
    ' Description: CompleteCIQDate
    ' ---------------------------------------------------------------------
    Public Property CompleteCIQDate() As Date
        Get
            CompleteCIQDate = dtCompleteCIQDate
        End Get
        Set(ByVal Value As Date)
            If dtCompleteCIQDate <> Value Then
                dtCompleteCIQDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 when cleared.
    ''' </summary>
    Private dtInformCustomsInspectionDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: InformCustomsInspectionDate
    ' Description: InformCustomsInspectionDate
    ' ---------------------------------------------------------------------
    Public Property InformCustomsInspectionDate() As Date
        Get
            InformCustomsInspectionDate = dtInformCustomsInspectionDate
        End Get
        Set(ByVal Value As Date)
            If dtInformCustomsInspectionDate <> Value Then
                dtInformCustomsInspectionDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date load and save path.
    ''' </summary>
    Private dtCompleteCustomsInspectionDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CompleteCustomsInspectionDate
    ' Description: CompleteCustomsInspectionDate
    ' ---------------------------------------------------------------------
    Public Property CompleteCustomsInspectionDate() As Date
        Get
            CompleteCustomsInspectionDate = dtCompleteCustomsInspectionDate
        End Get
        Set(ByVal Value As Date)
            If dtCompleteCustomsInspectionDate <> Value Then
                dtCompleteCustomsInspectionDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column kept apart from CustomsReleaseDate.
    ''' </summary>
    Private dtCICReleaseDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CICReleaseDate
    ' Description: CICReleaseDate
    ' ---------------------------------------------------------------------
    Public Property CICReleaseDate() As Date
        Get
            CICReleaseDate = dtCICReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtCICReleaseDate <> Value Then
                dtCICReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. SecondCustomsReleaseDate is a separate column.
    ''' </summary>
    Private dtCustomsReleaseDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CustomsReleaseDate
    ' Description: CustomsReleaseDate
    ' ---------------------------------------------------------------------
    Public Property CustomsReleaseDate() As Date
        Get
            CustomsReleaseDate = dtCustomsReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtCustomsReleaseDate <> Value Then
                dtCustomsReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtSecondCustomsReleaseDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SecondCustomsReleaseDate
    ' Description: SecondCustomsReleaseDate
    ' ---------------------------------------------------------------------
    Public Property SecondCustomsReleaseDate() As Date
        Get
            SecondCustomsReleaseDate = dtSecondCustomsReleaseDate
        End Get
        Set(ByVal Value As Date)
            If dtSecondCustomsReleaseDate <> Value Then
                dtSecondCustomsReleaseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, unlike the Date column PreRecordSingleDate; the two are stored independently.
    ''' </summary>
    Private strPreRecordedSingleDeclaration As String

    ' ---------------------------------------------------------------------
    ' Property Name: PreRecordedSingleDeclaration
    ' Description: PreRecordedSingleDeclaration
    ' ---------------------------------------------------------------------
    Public Property PreRecordedSingleDeclaration() As String
        Get
            PreRecordedSingleDeclaration = strPreRecordedSingleDeclaration
        End Get
        Set(ByVal Value As String)
            If strPreRecordedSingleDeclaration <> Value Then
                strPreRecordedSingleDeclaration = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date path.
    ''' </summary>
    Private dtDummyTaxBillDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: DummyTaxBillDate
    ' Description: DummyTaxBillDate
    ' ---------------------------------------------------------------------
    Public Property DummyTaxBillDate() As Date
        Get
            DummyTaxBillDate = dtDummyTaxBillDate
        End Get
        Set(ByVal Value As Date)
            If dtDummyTaxBillDate <> Value Then
                dtDummyTaxBillDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 after ClearData.
    ''' </summary>
    Private dtTaxPaymentDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: TaxPaymentDate
    ' Description: TaxPaymentDate
    ' ---------------------------------------------------------------------
    Public Property TaxPaymentDate() As Date
        Get
            TaxPaymentDate = dtTaxPaymentDate
        End Get
        Set(ByVal Value As Date)
            If dtTaxPaymentDate <> Value Then
                dtTaxPaymentDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column despite the name, loaded through DB_MyDate.
    ''' </summary>
    Private dtTaxRelease As Date

    ' ---------------------------------------------------------------------
    ' Property Name: TaxRelease
    ' Description: TaxRelease
    ' ---------------------------------------------------------------------
    Public Property TaxRelease() As Date
        Get
            TaxRelease = dtTaxRelease
        End Get
        Set(ByVal Value As Date)
            If dtTaxRelease <> Value Then
                dtTaxRelease = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtCancelCustomsInformationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CancelCustomsInformationDate
    ' Description: CancelCustomsInformationDate
    ' ---------------------------------------------------------------------
    Public Property CancelCustomsInformationDate() As Date
        Get
            CancelCustomsInformationDate = dtCancelCustomsInformationDate
        End Get
        Set(ByVal Value As Date)
            If dtCancelCustomsInformationDate <> Value Then
                dtCancelCustomsInformationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column written in the fixed pattern.
    ''' </summary>
    Private dtReDeclarationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReDeclarationDate
    ' Description: ReDeclarationDate
    ' ---------------------------------------------------------------------
    Public Property ReDeclarationDate() As Date
        Get
            ReDeclarationDate = dtReDeclarationDate
        End Get
        Set(ByVal Value As Date)
            If dtReDeclarationDate <> Value Then
                dtReDeclarationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, separate from SendPreRecordSingleDate.
    ''' </summary>
    Private dtPreRecordSingleDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: PreRecordSingleDate
    ' Description: PreRecordSingleDate
    ' ---------------------------------------------------------------------
    Public Property PreRecordSingleDate() As Date
        Get
            PreRecordSingleDate = dtPreRecordSingleDate
        End Get
        Set(ByVal Value As Date)
            If dtPreRecordSingleDate <> Value Then
                dtPreRecordSingleDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date path.
    ''' </summary>
    Private dtSendPreRecordSingleDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendPreRecordSingleDate
    ' Description: SendPreRecordSingleDate
    ' ---------------------------------------------------------------------
    Public Property SendPreRecordSingleDate() As Date
        Get
            SendPreRecordSingleDate = dtSendPreRecordSingleDate
        End Get
        Set(ByVal Value As Date)
            If dtSendPreRecordSingleDate <> Value Then
                dtSendPreRecordSingleDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. The spelling SendCIQTickertDate must match the column exactly.
    ''' </summary>
    Private dtSendCIQTickertDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendCIQTickertDate
    ' Description: SendCIQTickertDate
    ' ---------------------------------------------------------------------
    Public Property SendCIQTickertDate() As Date
        Get
            SendCIQTickertDate = dtSendCIQTickertDate
        End Get
        Set(ByVal Value As Date)
            If dtSendCIQTickertDate <> Value Then
                dtSendCIQTickertDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. SendBLTwoDate is a separate column.
    ''' </summary>
    Private dtSendBLDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendBLDate
    ' Description: SendBLDate
    ' ---------------------------------------------------------------------
    Public Property SendBLDate() As Date
        Get
            SendBLDate = dtSendBLDate
        End Get
        Set(ByVal Value As Date)
            If dtSendBLDate <> Value Then
                dtSendBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. The spelling ReturenTaxDate is used unchanged in all three SQL strings.
    ''' </summary>
    Private dtReturenTaxDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReturenTaxDate
    ' Description: ReturenTaxDate
    ' ---------------------------------------------------------------------
    Public Property ReturenTaxDate() As Date
        Get
            ReturenTaxDate = dtReturenTaxDate
        End Get
        Set(ByVal Value As Date)
            If dtReturenTaxDate <> Value Then
                dtReturenTaxDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, one of several free-text columns, each stored separately.
    ''' </summary>
    Private strRemark As String

    ' ---------------------------------------------------------------------
    ' Property Name: Remark
    ' Description: Remark
    ' ---------------------------------------------------------------------
    Public Property Remark() As String
        Get
            Remark = strRemark
        End Get
        Set(ByVal Value As String)
            If strRemark <> Value Then
                strRemark = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtTerminalInDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: TerminalInDate
    ' Description: TerminalInDate
    ' ---------------------------------------------------------------------
    Public Property TerminalInDate() As Date
        Get
            TerminalInDate = dtTerminalInDate
        End Get
        Set(ByVal Value As Date)
            If dtTerminalInDate <> Value Then
                dtTerminalInDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, distinct from BLReceiveDate and ReceiveBLTwoDate.
    ''' </summary>
    Private dtReceiveBLDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveBLDate
    ' Description: ReceiveBLDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveBLDate() As Date
        Get
            ReceiveBLDate = dtReceiveBLDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveBLDate <> Value Then
                dtReceiveBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, 1900-01-01 after ClearData.
    ''' </summary>
    Private dtReceiveDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveDate
    ' Description: ReceiveDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveDate() As Date
        Get
            ReceiveDate = dtReceiveDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveDate <> Value Then
                dtReceiveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual date path.
    ''' </summary>
    Private dtEstimateDeliveryDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: EstimateDeliveryDate
    ' Description: EstimateDeliveryDate
    ' ---------------------------------------------------------------------
    Public Property EstimateDeliveryDate() As Date
        Get
            EstimateDeliveryDate = dtEstimateDeliveryDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimateDeliveryDate <> Value Then
                dtEstimateDeliveryDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, distinct from Carrier.
    ''' </summary>
    Private strCarrierNO As String

    ' ---------------------------------------------------------------------
    ' Property Name: CarrierNO
    ' Description: CarrierNO
    ' ---------------------------------------------------------------------
    Public Property CarrierNO() As String
        Get
            CarrierNO = strCarrierNO
        End Get
        Set(ByVal Value As String)
            If strCarrierNO <> Value Then
                strCarrierNO = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column stored beside the Integer RGType, never derived from it.
    ''' </summary>
    Private strRG As String

    ' ---------------------------------------------------------------------
    ' Property Name: RG
    ' Description: RG
    ' ---------------------------------------------------------------------
    Public Property RG() As String
        Get
            RG = strRG
        End Get
        Set(ByVal Value As String)
            If strRG <> Value Then
                strRG = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column separate from SendBLDate.
    ''' </summary>
    Private dtSendBLTwoDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SendBLTwoDate
    ' Description: SendBLTwoDate
    ' ---------------------------------------------------------------------
    Public Property SendBLTwoDate() As Date
        Get
            SendBLTwoDate = dtSendBLTwoDate
        End Get
        Set(ByVal Value As Date)
            If dtSendBLTwoDate <> Value Then
                dtSendBLTwoDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column distinct from RETD; neither one is filled from the other.
    ''' </summary>
    Private dtETD As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ETD
    ' Description: ETD
    ' ---------------------------------------------------------------------
    Public Property ETD() As Date
        Get
            ETD = dtETD
        End Get
        Set(ByVal Value As Date)
            If dtETD <> Value Then
                dtETD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, distinct from RETA.
    ''' </summary>
    Private dtETA As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ETA
    ' Description: ETA
    ' ---------------------------------------------------------------------
    Public Property ETA() As Date
        Get
            ETA = dtETA
        End Get
        Set(ByVal Value As Date)
            If dtETA <> Value Then
                dtETA = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtATD As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ATD
    ' Description: ATD
    ' ---------------------------------------------------------------------
    Public Property ATD() As Date
        Get
            ATD = dtATD
        End Get
        Set(ByVal Value As Date)
            If dtATD <> Value Then
                dtATD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. No check against ATD runs here.
    ''' </summary>
    Private dtATA As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ATA
    ' Description: ATA
    ' ---------------------------------------------------------------------
    Public Property ATA() As Date
        Get
            ATA = dtATA
        End Get
        Set(ByVal Value As Date)
            If dtATA <> Value Then
                dtATA = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column separate from ReturnContainerDate.
    ''' </summary>
    Private dtPODCNTRReturnDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: PODCNTRReturnDate
    ' Description: PODCNTRReturnDate
    ' ---------------------------------------------------------------------
    Public Property PODCNTRReturnDate() As Date
        Get
            PODCNTRReturnDate = dtPODCNTRReturnDate
        End Get
        Set(ByVal Value As Date)
            If dtPODCNTRReturnDate <> Value Then
                dtPODCNTRReturnDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column, 0 after ClearData, independent of Quantity.
    ''' </summary>
    Private cBookingQuantity As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: BookingQuantity
    ' Description: BookingQuantity
    ' ---------------------------------------------------------------------
    Public Property BookingQuantity() As Decimal
        Get
            BookingQuantity = cBookingQuantity
        End Get
        Set(ByVal Value As Decimal)
            If cBookingQuantity <> Value Then
                cBookingQuantity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column, not Boolean. It is stored as text and compared as a string, so the setter
    ''' accepts any text, and ClearData leaves it empty.
    ''' </summary>
    Private strCANCEL As String

    ' ---------------------------------------------------------------------
    ' Property Name: CANCEL
    ' Description: CANCEL
    ' ---------------------------------------------------------------------
    Public Property CANCEL() As String
        Get
            CANCEL = strCANCEL
        End Get
        Set(ByVal Value As String)
            If strCANCEL <> Value Then
                strCANCEL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer flag, -1 when cleared.
    ''' </summary>
    Private lChangeBKGFlag As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: ChangeBKGFlag
    ' Description: ChangeBKGFlag
    ' ---------------------------------------------------------------------
    Public Property ChangeBKGFlag() As Integer
        Get
            ChangeBKGFlag = lChangeBKGFlag
        End Get
        Set(ByVal Value As Integer)
            If lChangeBKGFlag <> Value Then
                lChangeBKGFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer flag with the same -1 default. Nothing here ties it to the CANCEL text.
    ''' </summary>
    Private lCauseForCancelBKGFlag As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: CauseForCancelBKGFlag
    ' Description: CauseForCancelBKGFlag
    ' ---------------------------------------------------------------------
    Public Property CauseForCancelBKGFlag() As Integer
        Get
            CauseForCancelBKGFlag = lCauseForCancelBKGFlag
        End Get
        Set(ByVal Value As Integer)
            If lCauseForCancelBKGFlag <> Value Then
                lCauseForCancelBKGFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column separate from Remark and Note.
    ''' </summary>
    Private strRemarkNote As String

    ' ---------------------------------------------------------------------
    ' Property Name: RemarkNote
    ' Description: RemarkNote
    ' ---------------------------------------------------------------------
    Public Property RemarkNote() As String
        Get
            RemarkNote = strRemarkNote
        End Get
        Set(ByVal Value As String)
            If strRemarkNote <> Value Then
                strRemarkNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Integer flag, -1 when cleared. It is separate from the COONO text.
    ''' </summary>
    Private lCOOFlag As Integer

    ' ---------------------------------------------------------------------
    ' Property Name: COOFlag
    ' Description: COOFlag
    ' ---------------------------------------------------------------------
    Public Property COOFlag() As Integer
        Get
            COOFlag = lCOOFlag
        End Get
        Set(ByVal Value As Integer)
            If lCOOFlag <> Value Then
                lCOOFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column distinct from ReceiveBLDate.
    ''' </summary>
    Private dtReceiveBLTwoDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReceiveBLTwoDate
    ' Description: ReceiveBLTwoDate
    ' ---------------------------------------------------------------------
    Public Property ReceiveBLTwoDate() As Date
        Get
            ReceiveBLTwoDate = dtReceiveBLTwoDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveBLTwoDate <> Value Then
                dtReceiveBLTwoDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, separate from CompleteCIQDate.
    ''' </summary>
    Private dtCIQCompleteDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: CIQCompleteDate
    ' Description: CIQCompleteDate
    ' ---------------------------------------------------------------------
    Public Property CIQCompleteDate() As Date
        Get
            CIQCompleteDate = dtCIQCompleteDate
        End Get
        Set(ByVal Value As Date)
            If dtCIQCompleteDate <> Value Then
                dtCIQCompleteDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column with the usual reset value.
    ''' </summary>
    Private dtArriveWHDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ArriveWHDate
    ' Description: ArriveWHDate
    ' ---------------------------------------------------------------------
    Public Property ArriveWHDate() As Date
        Get
            ArriveWHDate = dtArriveWHDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveWHDate <> Value Then
                dtArriveWHDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column, separate from PODCNTRReturnDate.
    ''' </summary>
    Private dtReturnContainerDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: ReturnContainerDate
    ' Description: ReturnContainerDate
    ' ---------------------------------------------------------------------
    Public Property ReturnContainerDate() As Date
        Get
            ReturnContainerDate = dtReturnContainerDate
        End Get
        Set(ByVal Value As Date)
            If dtReturnContainerDate <> Value Then
                dtReturnContainerDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column, 0 after ClearData and written unquoted.
    ''' </summary>
    Private cDetentionFee As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: DetentionFee
    ' Description: DetentionFee
    ' ---------------------------------------------------------------------
    Public Property DetentionFee() As Decimal
        Get
            DetentionFee = cDetentionFee
        End Get
        Set(ByVal Value As Decimal)
            If cDetentionFee <> Value Then
                cDetentionFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal column despite the name; it defaults to 0 and is saved as a bare number.
    ''' </summary>
    Private cRepairContainer As Decimal

    ' ---------------------------------------------------------------------
    ' Property Name: RepairContainer
    ' Description: RepairContainer
    ' ---------------------------------------------------------------------
    Public Property RepairContainer() As Decimal
        Get
            RepairContainer = cRepairContainer
        End Get
        Set(ByVal Value As Decimal)
            If cRepairContainer <> Value Then
                cRepairContainer = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String column with an empty-string default.
    ''' </summary>
    Private strNote As String

    ' ---------------------------------------------------------------------
    ' Property Name: Note
    ' Description: Note
    ' ---------------------------------------------------------------------
    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote <> Value Then
                strNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column distinct from SubmitInfoDate. Both are written on every save.
    ''' </summary>
    Private dtSubmitInformationDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SubmitInformationDate
    ' Description: SubmitInformationDate
    ' ---------------------------------------------------------------------
    Public Property SubmitInformationDate() As Date
        Get
            SubmitInformationDate = dtSubmitInformationDate
        End Get
        Set(ByVal Value As Date)
            If dtSubmitInformationDate <> Value Then
                dtSubmitInformationDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Date column. It is the last column in both SQL builders, which is why its entry there has no
    ''' trailing comma.
    ''' </summary>
    Private dtSubmitInfoDate As Date

    ' ---------------------------------------------------------------------
    ' Property Name: SubmitInfoDate
    ' Description: SubmitInfoDate
    ' ---------------------------------------------------------------------
    Public Property SubmitInfoDate() As Date
        Get
            SubmitInfoDate = dtSubmitInfoDate
        End Get
        Set(ByVal Value As Date)
            If dtSubmitInfoDate <> Value Then
                dtSubmitInfoDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' ---------------------------------------------------------------------
    ' Function Name: LoadFromDB
    ' Description:
    '   Load data from database
    ' Parameters:
    '   ByVal lKey As Integer
    ' Returns:
    '   Boolean
    ' ---------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error from here on jumps to L1, which wipes the object. The key checks below
        ' run before any state is touched.
        On Error GoTo L1

        '-------------------------------
        If lKey < 0 Then lKey = lReportID
        ' A key that is still negative after the fallback, as on a new or cleared object called
        ' without an argument, returns the default False without changing fields, status or
        ' ErrorMessage.
        If lKey < 0 Then Exit Function

        '---Retrieve data from server
        LoadFromDB = False
        ' The connection is checked on every call. A dropped connection sets the fixed message and
        ' then clears the object through L1.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the key or the status. Both are set here,
            ' and only on success, so the object never claims a key whose row it did not read.
            If LoadDataFromDB(lKey) = True Then
                lReportID = lKey
                LoadFromDB = True
            Else
                ' A missing row and a read error both end in L1. The object is then reset to a
                ' blank New one, and any unsaved edits are lost.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '-------------------------------
        lObjStatus = SysObjStatusConstants.SysObjStatusCopied
        ' Leaves before the handler, so a successful load keeps its fields.
        Exit Function

' Reached by GoTo as well as by errors. ClearData sets ReportID to -1 and the status to New, so a
' later LoadFromDB() without a key exits early instead of retrying.
L1:
        '---Clear Data
        ClearData()

        ' Appends rather than replaces, so a connection message set above stays in front of any
        ' error text.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: CopyFromDB
    ' Parameters:
    '   ByVal lKey As Integer
    ' Returns:
    '   Boolean
    ' ---------------------------------------------------------------------
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same fallback as LoadFromDB: called without an argument, the current ReportID is the
        ' source row.
        If lKey < 0 Then lKey = lReportID

        ' A negative key returns False and leaves the object untouched.
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lReportID And lObjStatus = SysObjStatusConstants.SysObjStatusCopied Then
            ' Same key, already in sync. The fields are kept and the status flips to New, so the
            ' next SaveToDB inserts a second row with these values. ReportID is cleared, as after
            ' a fresh load, until that insert sets the new ID.
            lReportID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew

            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' Reached for a different key, or for the same key when the object is New or Modified.
            ' The row is read again first, so unsaved edits are lost. Example: a Modified object
            ' with ReportID 42 calling CopyFromDB() reloads row 42, then drops the key and becomes
            ' New.
            lReportID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew

            ' The object now holds a loaded row with no key, so the next SaveToDB inserts it as a
            ' new row.
            CopyFromDB = True
        Else
            ' On this path LoadFromDB has already cleared the object and recorded the error.
            CopyFromDB = False
        End If
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: SaveToDB
    ' Description:
    '   Save data into database
    ' Returns:
    '   Boolean
    ' ---------------------------------------------------------------------
    Public Function SaveToDB() As Boolean
        ' Errors and the explicit failure branches share L1. L1 leaves the fields and the status
        ' as they were, so the caller can fix the problem and call again.
        On Error GoTo L1

        '-------------------------------
        Dim strSQL As String

        '---Retrieve data from server
        SaveToDB = False
        ' The connection is checked before any SQL is built.
        If G_objService.DB_IsConnect Then
            ' Only the status decides the statement; the fields are never compared with the
            ' database.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    ' The insert does not list ReportID, so the new key comes only from
                    ' DB_GetInsertID.
                    strSQL = GetInsertSQL()
                    ' lReportID takes the returned value before the test. After a failed insert it
                    ' holds that zero or negative value while the status stays New, so a retry
                    ' inserts again.
                    lReportID = G_objService.DB_GetInsertID(strSQL, False)
                    If lReportID > 0 Then
                        ' A successful insert leaves the object Copied with its new key. A second
                        ' SaveToDB straight away writes nothing, and a later property change
                        ' produces an UPDATE of that key.
                        lObjStatus = SysObjStatusConstants.SysObjStatusCopied
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.SysObjStatusModified
                    ' Rewrites every column, not only the ones that changed, for the row whose
                    ' ReportID is lReportID.
                    strSQL = GetUpdateSQL()
                    ' On failure the status stays Modified, so the same UPDATE can be tried again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusCopied
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.SysObjStatusCopied
                    ' Nothing to write, so this succeeds with no database call beyond the
                    ' connection check.
                    SaveToDB = True

                ' Catches Empty and any other value set through the ObjStatus property.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            ' The connection test runs before the status is looked at, so a Copied object on a
            ' dropped connection still fails.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '-------------------------------
        Exit Function

L1:
        ' Appends ErrorToString() after any fixed message assigned above.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: Delete
    ' Description:
    '   Delete record from DB
    ' Parameters:
    '   lKey As Integer
    ' Returns:
    '   Boolean
    ' ---------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Errors jump to L1, which only records failure; the object keeps whatever state it had
        ' reached.
        On Error GoTo L1

        '---Declare variables
        Dim strSQL As String

        '-------------------------------
        If lKey < 0 Then lKey = lReportID
        ' Without a usable key this returns False with a fixed message, before any database
        ' access.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' This check reads the row into every field directly. The key and status then follow the
        ' loaded row, so the fields always belong to the key held.
        If LoadDataFromDB(lKey) = False Then
            ' A missing row and a read error both return here. A read error may already have
            ' overwritten some fields.
            Delete = False
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If
        lReportID = lKey
        lObjStatus = SysObjStatusConstants.SysObjStatusCopied

        '---Retrieve data from server
        Delete = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so the statement text is always "Delete From SvcReport Where
            ' ReportID= " followed by its digits, for example 42.
            strSQL = "Delete From SvcReport Where ReportID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' A successful delete leaves no row behind the key. ClearData below then blanks
                ' the fields and sets ReportID to -1, leaving a New object.
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' On failure the object keeps the row just read, with ReportID lKey and status
                ' Copied.
                GoTo L1
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '-------------------------------
        ClearData()
        ' Skips the handler, so a successful delete returns True.
        Exit Function

L1:
        ' Appends to whatever message was set above.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: LoadDataFromDB
    ' Description:
    '   Load data from DB
    ' Parameters:
    '   lKey As Integer
    ' Returns:
    '   Boolean
    ' ---------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Errors jump to L0, which reports failure. Whether the object is cleared is left to the
        ' caller.
        On Error GoTo L0
        Dim oRS As ADODB.Recordset

        ' The Integer key is concatenated into the query, for example "Select * From SvcReport
        ' Where ReportID= 42". Only the first row returned is read.
        oRS = G_objService.DB_ExecSelectSQL("Select * From SvcReport Where ReportID= " & lKey, False)
        ' With no row, the recordset is closed and False is returned. No field is touched and
        ' ErrorMessage is unchanged.
        If oRS.EOF Then
            LoadDataFromDB = False
            oRS.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Columns are read by name, so each name must exist in the table. A renamed column raises
        ' an error at its line and sends control to L0.
        strWWLNO = G_objService.SB_MyTrim(oRS.Fields("WWLNO").Value)
        strPONO = G_objService.SB_MyTrim(oRS.Fields("PONO").Value)
        strShipmentNO = G_objService.SB_MyTrim(oRS.Fields("ShipmentNO").Value)
        strDNNO = G_objService.SB_MyTrim(oRS.Fields("DNNO").Value)
        ' Integer and Decimal columns pass through SB_MyVal, and the result is converted
        ' implicitly to the field's type under Option Strict Off.
        lShipmentType = G_objService.SB_MyVal(oRS.Fields("ShipmentType").Value)
        lShipmentModelType = G_objService.SB_MyVal(oRS.Fields("ShipmentModelType").Value)
        lBLType = G_objService.SB_MyVal(oRS.Fields("BLType").Value)
        lIncotermType = G_objService.SB_MyVal(oRS.Fields("IncotermType").Value)
        strCOONO = G_objService.SB_MyTrim(oRS.Fields("COONO").Value)
        strCarrier = G_objService.SB_MyTrim(oRS.Fields("Carrier").Value)
        lRGType = G_objService.SB_MyVal(oRS.Fields("RGType").Value)
        strPOL = G_objService.SB_MyTrim(oRS.Fields("POL").Value)
        strPOD = G_objService.SB_MyTrim(oRS.Fields("POD").Value)
        ' Date columns pass through DB_MyDate before landing in Date fields.
        dtRETD = G_objService.DB_MyDate(oRS.Fields("RETD").Value)
        dtRETA = G_objService.DB_MyDate(oRS.Fields("RETA").Value)
        lComodityType = G_objService.SB_MyVal(oRS.Fields("ComodityType").Value)
        strDGClassfication = G_objService.SB_MyTrim(oRS.Fields("DGClassfication").Value)
        strUNCode = G_objService.SB_MyTrim(oRS.Fields("UNCode").Value)
        strContainerType = G_objService.SB_MyTrim(oRS.Fields("ContainerType").Value)
        ' Decimal columns use the same SB_MyVal path as the Integer codes.
        cContainerAmount = G_objService.SB_MyVal(oRS.Fields("ContainerAmount").Value)
        cQuantity = G_objService.SB_MyVal(oRS.Fields("Quantity").Value)
        cGW = G_objService.SB_MyVal(oRS.Fields("GW").Value)
        cNW = G_objService.SB_MyVal(oRS.Fields("NW").Value)
        cVolume = G_objService.SB_MyVal(oRS.Fields("Volume").Value)
        dtCargoReadyDate = G_objService.DB_MyDate(oRS.Fields("CargoReadyDate").Value)
        dtReceiveBKGDate = G_objService.DB_MyDate(oRS.Fields("ReceiveBKGDate").Value)
        dtInputDate = G_objService.DB_MyDate(oRS.Fields("InputDate").Value)
        dtSendBKGDate = G_objService.DB_MyDate(oRS.Fields("SendBKGDate").Value)
        dtBKGDate = G_objService.DB_MyDate(oRS.Fields("BKGDate").Value)
        strPort = G_objService.SB_MyTrim(oRS.Fields("Port").Value)
        strLane = G_objService.SB_MyTrim(oRS.Fields("Lane").Value)
        strVessel = G_objService.SB_MyTrim(oRS.Fields("Vessel").Value)
        strBookingNO = G_objService.SB_MyTrim(oRS.Fields("BookingNO").Value)
        dtBKGConfirmDate = G_objService.DB_MyDate(oRS.Fields("BKGConfirmDate").Value)
        strBLNO = G_objService.SB_MyTrim(oRS.Fields("BLNO").Value)
        strHBLNO = G_objService.SB_MyTrim(oRS.Fields("HBLNO").Value)
        lPreAlloCheckFlag = G_objService.SB_MyVal(oRS.Fields("PreAlloCheckFlag").Value)
        dtEstimatedCntrLoadDate = G_objService.DB_MyDate(oRS.Fields("EstimatedCntrLoadDate").Value)
        dtCntrLoadDate = G_objService.DB_MyDate(oRS.Fields("CntrLoadDate").Value)
        cUSDAmount = G_objService.SB_MyVal(oRS.Fields("USDAmount").Value)
        lOFPaidFlag = G_objService.SB_MyVal(oRS.Fields("OFPaidFlag").Value)
        dtDGSubmitDate = G_objService.DB_MyDate(oRS.Fields("DGSubmitDate").Value)
        dtReceiveCustomDocDate = G_objService.DB_MyDate(oRS.Fields("ReceiveCustomDocDate").Value)
        dtSOCheckDate = G_objService.DB_MyDate(oRS.Fields("SOCheckDate").Value)
        dtExchangeBLDate = G_objService.DB_MyDate(oRS.Fields("ExchangeBLDate").Value)
        dtExchangeEquipmentListDate = G_objService.DB_MyDate(oRS.Fields("ExchangeEquipmentListDate").Value)
        dtEstimateLoadDate = G_objService.DB_MyDate(oRS.Fields("EstimateLoadDate").Value)
        dtDeliveryPlantDate = G_objService.DB_MyDate(oRS.Fields("DeliveryPlantDate").Value)
        dtActualLoadDate = G_objService.DB_MyDate(oRS.Fields("ActualLoadDate").Value)
        dtEnterPortDate = G_objService.DB_MyDate(oRS.Fields("EnterPortDate").Value)
        dtAcceptDate = G_objService.DB_MyDate(oRS.Fields("AcceptDate").Value)
        dtContainerLoadDate = G_objService.DB_MyDate(oRS.Fields("ContainerLoadDate").Value)
        strDamageRemark = G_objService.SB_MyTrim(oRS.Fields("DamageRemark").Value)
        dtContraLoadDate = G_objService.DB_MyDate(oRS.Fields("ContraLoadDate").Value)
        strContainerNO = G_objService.SB_MyTrim(oRS.Fields("ContainerNO").Value)
        ' The three similarly named customs-document dates each read their own column here and
        ' further down.
        dtReceiveCustomsDocs = G_objService.DB_MyDate(oRS.Fields("ReceiveCustomsDocs").Value)
        dtCompleteDocsDate = G_objService.DB_MyDate(oRS.Fields("CompleteDocsDate").Value)
        dtEstimatedCustomsDeclarationDate = G_objService.DB_MyDate(oRS.Fields("EstimatedCustomsDeclarationDate").Value)
        dtSendCustomsDocsDate = G_objService.DB_MyDate(oRS.Fields("SendCustomsDocsDate").Value)
        dtSendExchangeBLDate = G_objService.DB_MyDate(oRS.Fields("SendExchangeBLDate").Value)
        dtReceiveCustomsdocsDate = G_objService.DB_MyDate(oRS.Fields("ReceiveCustomsdocsDate").Value)
        dtBLReceiveDate = G_objService.DB_MyDate(oRS.Fields("BLReceiveDate").Value)
        dtExchangCICDate = G_objService.DB_MyDate(oRS.Fields("ExchangCICDate").Value)
        dtCompleteCIC = G_objService.DB_MyDate(oRS.Fields("CompleteCIC").Value)
        dtSOCheckTwoDate = G_objService.DB_MyDate(oRS.Fields("SOCheckTwoDate").Value)
        strDocsRemark = G_objService.SB_MyTrim(oRS.Fields("DocsRemark").Value)
        dtCheckDocsDate = G_objService.DB_MyDate(oRS.Fields("CheckDocsDate").Value)
        dtQuarantinedeclarationDate = G_objService.DB_MyDate(oRS.Fields("QuarantinedeclarationDate").Value)
        dtCustomsclearanceDate = G_objService.DB_MyDate(oRS.Fields("CustomsclearanceDate").Value)
        dtCustomsDeclarationDate = G_objService.DB_MyDate(oRS.Fields("CustomsDeclarationDate").Value)
        dtInformCIQDate = G_objService.DB_MyDate(oRS.Fields("InformCIQDate").Value)
        dtCompleteCIQDate = G_objService.DB_MyDate(oRS.Fields("CompleteCIQDate").Value)
        dtInformCustomsInspectionDate = G_objService.DB_MyDate(oRS.Fields("InformCustomsInspectionDate").Value)
        dtCompleteCustomsInspectionDate = G_objService.DB_MyDate(oRS.Fields("CompleteCustomsInspectionDate").Value)
        dtCICReleaseDate = G_objService.DB_MyDate(oRS.Fields("CICReleaseDate").Value)
        dtCustomsReleaseDate = G_objService.DB_MyDate(oRS.Fields("CustomsReleaseDate").Value)
        dtSecondCustomsReleaseDate = G_objService.DB_MyDate(oRS.Fields("SecondCustomsReleaseDate").Value)
        strPreRecordedSingleDeclaration = G_objService.SB_MyTrim(oRS.Fields("PreRecordedSingleDeclaration").Value)
        dtDummyTaxBillDate = G_objService.DB_MyDate(oRS.Fields("DummyTaxBillDate").Value)
        dtTaxPaymentDate = G_objService.DB_MyDate(oRS.Fields("TaxPaymentDate").Value)
        dtTaxRelease = G_objService.DB_MyDate(oRS.Fields("TaxRelease").Value)
        dtCancelCustomsInformationDate = G_objService.DB_MyDate(oRS.Fields("CancelCustomsInformationDate").Value)
        dtReDeclarationDate = G_objService.DB_MyDate(oRS.Fields("ReDeclarationDate").Value)
        dtPreRecordSingleDate = G_objService.DB_MyDate(oRS.Fields("PreRecordSingleDate").Value)
        dtSendPreRecordSingleDate = G_objService.DB_MyDate(oRS.Fields("SendPreRecordSingleDate").Value)
        dtSendCIQTickertDate = G_objService.DB_MyDate(oRS.Fields("SendCIQTickertDate").Value)
        dtSendBLDate = G_objService.DB_MyDate(oRS.Fields("SendBLDate").Value)
        dtReturenTaxDate = G_objService.DB_MyDate(oRS.Fields("ReturenTaxDate").Value)
        strRemark = G_objService.SB_MyTrim(oRS.Fields("Remark").Value)
        dtTerminalInDate = G_objService.DB_MyDate(oRS.Fields("TerminalInDate").Value)
        dtReceiveBLDate = G_objService.DB_MyDate(oRS.Fields("ReceiveBLDate").Value)
        dtReceiveDate = G_objService.DB_MyDate(oRS.Fields("ReceiveDate").Value)
        dtEstimateDeliveryDate = G_objService.DB_MyDate(oRS.Fields("EstimateDeliveryDate").Value)
        strCarrierNO = G_objService.SB_MyTrim(oRS.Fields("CarrierNO").Value)
        strRG = G_objService.SB_MyTrim(oRS.Fields("RG").Value)
        dtSendBLTwoDate = G_objService.DB_MyDate(oRS.Fields("SendBLTwoDate").Value)
        dtETD = G_objService.DB_MyDate(oRS.Fields("ETD").Value)
        dtETA = G_objService.DB_MyDate(oRS.Fields("ETA").Value)
        dtATD = G_objService.DB_MyDate(oRS.Fields("ATD").Value)
        dtATA = G_objService.DB_MyDate(oRS.Fields("ATA").Value)
        dtPODCNTRReturnDate = G_objService.DB_MyDate(oRS.Fields("PODCNTRReturnDate").Value)
        cBookingQuantity = G_objService.SB_MyVal(oRS.Fields("BookingQuantity").Value)
        ' CANCEL is read as text through SB_MyTrim, like the other String columns.
        strCANCEL = G_objService.SB_MyTrim(oRS.Fields("CANCEL").Value)
        lChangeBKGFlag = G_objService.SB_MyVal(oRS.Fields("ChangeBKGFlag").Value)
        lCauseForCancelBKGFlag = G_objService.SB_MyVal(oRS.Fields("CauseForCancelBKGFlag").Value)
        strRemarkNote = G_objService.SB_MyTrim(oRS.Fields("RemarkNote").Value)
        lCOOFlag = G_objService.SB_MyVal(oRS.Fields("COOFlag").Value)
        dtReceiveBLTwoDate = G_objService.DB_MyDate(oRS.Fields("ReceiveBLTwoDate").Value)
        dtCIQCompleteDate = G_objService.DB_MyDate(oRS.Fields("CIQCompleteDate").Value)
        dtArriveWHDate = G_objService.DB_MyDate(oRS.Fields("ArriveWHDate").Value)
        dtReturnContainerDate = G_objService.DB_MyDate(oRS.Fields("ReturnContainerDate").Value)
        cDetentionFee = G_objService.SB_MyVal(oRS.Fields("DetentionFee").Value)
        cRepairContainer = G_objService.SB_MyVal(oRS.Fields("RepairContainer").Value)
        strNote = G_objService.SB_MyTrim(oRS.Fields("Note").Value)
        dtSubmitInformationDate = G_objService.DB_MyDate(oRS.Fields("SubmitInformationDate").Value)
        dtSubmitInfoDate = G_objService.DB_MyDate(oRS.Fields("SubmitInfoDate").Value)
        ' Closing here and in the EOF branch releases the recordset on both normal paths.
        oRS.Close()
        Exit Function

' The handler does not restore fields that were already assigned. It reports failure, appends
' the error text and closes the recordset.
L0:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' oRS is Nothing when DB_ExecSelectSQL itself failed, hence the Nothing check before State
        ' is read.
        If Not oRS Is Nothing AndAlso oRS.State = ObjectStateEnum.adStateOpen Then oRS.Close()
        ' The caller receives False and decides whether to clear the partly filled fields.
        LoadDataFromDB = False
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: GetUpdateSQL
    ' Description:
    '   Return the update SQL
    ' Returns:
    '   String
    ' ---------------------------------------------------------------------
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' Builds a single SET list in the same column order as GetInsertSQL. Each item ends with a
        ' comma except the last (SubmitInfoDate), so a column added at the end must move that
        ' comma.
        strSQL = "Update SvcReport Set "

        ' Text values go inside single quotes after SB_FormatSQLString.
        strSQL = strSQL & "WWLNO ='" & G_objService.SB_FormatSQLString(strWWLNO) & "',"
        strSQL = strSQL & "PONO ='" & G_objService.SB_FormatSQLString(strPONO) & "',"
        strSQL = strSQL & "ShipmentNO ='" & G_objService.SB_FormatSQLString(strShipmentNO) & "',"
        strSQL = strSQL & "DNNO ='" & G_objService.SB_FormatSQLString(strDNNO) & "',"
        ' Integer values are appended bare, so a cleared code yields "ShipmentType =-1,".
        strSQL = strSQL & "ShipmentType =" & lShipmentType & ","
        strSQL = strSQL & "ShipmentModelType =" & lShipmentModelType & ","
        strSQL = strSQL & "BLType =" & lBLType & ","
        strSQL = strSQL & "IncotermType =" & lIncotermType & ","
        strSQL = strSQL & "COONO ='" & G_objService.SB_FormatSQLString(strCOONO) & "',"
        strSQL = strSQL & "Carrier ='" & G_objService.SB_FormatSQLString(strCarrier) & "',"
        strSQL = strSQL & "RGType =" & lRGType & ","
        strSQL = strSQL & "POL ='" & G_objService.SB_FormatSQLString(strPOL) & "',"
        strSQL = strSQL & "POD ='" & G_objService.SB_FormatSQLString(strPOD) & "',"
        ' Dates are quoted in yyyy-MM-dd HH:mm:ss, so a cleared date yields "RETD ='1900-01-01
        ' 00:00:00',".
        strSQL = strSQL & "RETD ='" & Format(dtRETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "RETA ='" & Format(dtRETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ComodityType =" & lComodityType & ","
        strSQL = strSQL & "DGClassfication ='" & G_objService.SB_FormatSQLString(strDGClassfication) & "',"
        strSQL = strSQL & "UNCode ='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "ContainerType ='" & G_objService.SB_FormatSQLString(strContainerType) & "',"
        ' Decimals are appended bare, so a cleared amount yields "ContainerAmount =0,".
        strSQL = strSQL & "ContainerAmount =" & cContainerAmount & ","
        strSQL = strSQL & "Quantity =" & cQuantity & ","
        strSQL = strSQL & "GW =" & cGW & ","
        strSQL = strSQL & "NW =" & cNW & ","
        strSQL = strSQL & "Volume =" & cVolume & ","
        strSQL = strSQL & "CargoReadyDate ='" & Format(dtCargoReadyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiveBKGDate ='" & Format(dtReceiveBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InputDate ='" & Format(dtInputDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendBKGDate ='" & Format(dtSendBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BKGDate ='" & Format(dtBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Port ='" & G_objService.SB_FormatSQLString(strPort) & "',"
        strSQL = strSQL & "Lane ='" & G_objService.SB_FormatSQLString(strLane) & "',"
        strSQL = strSQL & "Vessel ='" & G_objService.SB_FormatSQLString(strVessel) & "',"
        strSQL = strSQL & "BookingNO ='" & G_objService.SB_FormatSQLString(strBookingNO) & "',"
        strSQL = strSQL & "BKGConfirmDate ='" & Format(dtBKGConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BLNO ='" & G_objService.SB_FormatSQLString(strBLNO) & "',"
        strSQL = strSQL & "HBLNO ='" & G_objService.SB_FormatSQLString(strHBLNO) & "',"
        strSQL = strSQL & "PreAlloCheckFlag =" & lPreAlloCheckFlag & ","
        strSQL = strSQL & "EstimatedCntrLoadDate ='" & Format(dtEstimatedCntrLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CntrLoadDate ='" & Format(dtCntrLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "USDAmount =" & cUSDAmount & ","
        strSQL = strSQL & "OFPaidFlag =" & lOFPaidFlag & ","
        strSQL = strSQL & "DGSubmitDate ='" & Format(dtDGSubmitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiveCustomDocDate ='" & Format(dtReceiveCustomDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SOCheckDate ='" & Format(dtSOCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExchangeBLDate ='" & Format(dtExchangeBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExchangeEquipmentListDate ='" & Format(dtExchangeEquipmentListDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "EstimateLoadDate ='" & Format(dtEstimateLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DeliveryPlantDate ='" & Format(dtDeliveryPlantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ActualLoadDate ='" & Format(dtActualLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "EnterPortDate ='" & Format(dtEnterPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AcceptDate ='" & Format(dtAcceptDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ContainerLoadDate ='" & Format(dtContainerLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DamageRemark ='" & G_objService.SB_FormatSQLString(strDamageRemark) & "',"
        strSQL = strSQL & "ContraLoadDate ='" & Format(dtContraLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ContainerNO ='" & G_objService.SB_FormatSQLString(strContainerNO) & "',"
        strSQL = strSQL & "ReceiveCustomsDocs ='" & Format(dtReceiveCustomsDocs, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CompleteDocsDate ='" & Format(dtCompleteDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "EstimatedCustomsDeclarationDate ='" & Format(dtEstimatedCustomsDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendCustomsDocsDate ='" & Format(dtSendCustomsDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendExchangeBLDate ='" & Format(dtSendExchangeBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiveCustomsdocsDate ='" & Format(dtReceiveCustomsdocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BLReceiveDate ='" & Format(dtBLReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExchangCICDate ='" & Format(dtExchangCICDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CompleteCIC ='" & Format(dtCompleteCIC, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SOCheckTwoDate ='" & Format(dtSOCheckTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DocsRemark ='" & G_objService.SB_FormatSQLString(strDocsRemark) & "',"
        strSQL = strSQL & "CheckDocsDate ='" & Format(dtCheckDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "QuarantinedeclarationDate ='" & Format(dtQuarantinedeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomsclearanceDate ='" & Format(dtCustomsclearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomsDeclarationDate ='" & Format(dtCustomsDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InformCIQDate ='" & Format(dtInformCIQDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CompleteCIQDate ='" & Format(dtCompleteCIQDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InformCustomsInspectionDate ='" & Format(dtInformCustomsInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CompleteCustomsInspectionDate ='" & Format(dtCompleteCustomsInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CICReleaseDate ='" & Format(dtCICReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomsReleaseDate ='" & Format(dtCustomsReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SecondCustomsReleaseDate ='" & Format(dtSecondCustomsReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreRecordedSingleDeclaration ='" & G_objService.SB_FormatSQLString(strPreRecordedSingleDeclaration) & "',"
        strSQL = strSQL & "DummyTaxBillDate ='" & Format(dtDummyTaxBillDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TaxPaymentDate ='" & Format(dtTaxPaymentDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TaxRelease ='" & Format(dtTaxRelease, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CancelCustomsInformationDate ='" & Format(dtCancelCustomsInformationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReDeclarationDate ='" & Format(dtReDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PreRecordSingleDate ='" & Format(dtPreRecordSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendPreRecordSingleDate ='" & Format(dtSendPreRecordSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendCIQTickertDate ='" & Format(dtSendCIQTickertDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SendBLDate ='" & Format(dtSendBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReturenTaxDate ='" & Format(dtReturenTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Remark ='" & G_objService.SB_FormatSQLString(strRemark) & "',"
        strSQL = strSQL & "TerminalInDate ='" & Format(dtTerminalInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiveBLDate ='" & Format(dtReceiveBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceiveDate ='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "EstimateDeliveryDate ='" & Format(dtEstimateDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CarrierNO ='" & G_objService.SB_FormatSQLString(strCarrierNO) & "',"
        strSQL = strSQL & "RG ='" & G_objService.SB_FormatSQLString(strRG) & "',"
        strSQL = strSQL & "SendBLTwoDate ='" & Format(dtSendBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ETD ='" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ETA ='" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATD ='" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ATA ='" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PODCNTRReturnDate ='" & Format(dtPODCNTRReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' BookingQuantity is a Decimal and is written unquoted, like the other amounts.
        strSQL = strSQL & "BookingQuantity =" & cBookingQuantity & ","
        ' CANCEL is a String column and goes inside quotes, even though the flag columns around it
        ' are numbers.
        strSQL = strSQL & "CANCEL ='" & G_objService.SB_FormatSQLString(strCANCEL) & "',"
        strSQL = strSQL & "ChangeBKGFlag =" & lChangeBKGFlag & ","
        strSQL = strSQL & "CauseForCancelBKGFlag =" & lCauseForCancelBKGFlag & ","
        strSQL = strSQL & "RemarkNote ='" & G_objService.SB_FormatSQLString(strRemarkNote) & "',"
        strSQL = strSQL & "COOFlag =" & lCOOFlag & ","
        strSQL = strSQL & "ReceiveBLTwoDate ='" & Format(dtReceiveBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CIQCompleteDate ='" & Format(dtCIQCompleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveWHDate ='" & Format(dtArriveWHDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReturnContainerDate ='" & Format(dtReturnContainerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DetentionFee =" & cDetentionFee & ","
        strSQL = strSQL & "RepairContainer =" & cRepairContainer & ","
        strSQL = strSQL & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "SubmitInformationDate ='" & Format(dtSubmitInformationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Last SET item, with no trailing comma before the Where clause.
        strSQL = strSQL & "SubmitInfoDate ='" & Format(dtSubmitInfoDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' The leading space keeps Where apart from the closing quote. The key is whatever
        ' lReportID holds, so a forced Modified status with ReportID -1 gives "Where ReportID
        ' =-1".
        strSQL = strSQL & " Where ReportID =" & lReportID

        Return strSQL
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: GetInsertSQL
    ' Description:
    '   Return the insert SQL
    ' Returns:
    '   String
    ' ---------------------------------------------------------------------
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' Two parallel lists: column names first, then values in exactly the same order. A column
        ' added or removed must change both lists at the same position, or values land in the
        ' wrong columns.
        strSQL = "Insert Into SvcReport ("
        strSQL = strSQL & "WWLNO,"
        strSQL = strSQL & "PONO,"
        strSQL = strSQL & "ShipmentNO,"
        strSQL = strSQL & "DNNO,"
        strSQL = strSQL & "ShipmentType,"
        strSQL = strSQL & "ShipmentModelType,"
        strSQL = strSQL & "BLType,"
        strSQL = strSQL & "IncotermType,"
        strSQL = strSQL & "COONO,"
        strSQL = strSQL & "Carrier,"
        strSQL = strSQL & "RGType,"
        strSQL = strSQL & "POL,"
        strSQL = strSQL & "POD,"
        strSQL = strSQL & "RETD,"
        strSQL = strSQL & "RETA,"
        strSQL = strSQL & "ComodityType,"
        strSQL = strSQL & "DGClassfication,"
        strSQL = strSQL & "UNCode,"
        strSQL = strSQL & "ContainerType,"
        strSQL = strSQL & "ContainerAmount,"
        strSQL = strSQL & "Quantity,"
        strSQL = strSQL & "GW,"
        strSQL = strSQL & "NW,"
        strSQL = strSQL & "Volume,"
        strSQL = strSQL & "CargoReadyDate,"
        strSQL = strSQL & "ReceiveBKGDate,"
        strSQL = strSQL & "InputDate,"
        strSQL = strSQL & "SendBKGDate,"
        strSQL = strSQL & "BKGDate,"
        strSQL = strSQL & "Port,"
        strSQL = strSQL & "Lane,"
        strSQL = strSQL & "Vessel,"
        strSQL = strSQL & "BookingNO,"
        strSQL = strSQL & "BKGConfirmDate,"
        strSQL = strSQL & "BLNO,"
        strSQL = strSQL & "HBLNO,"
        strSQL = strSQL & "PreAlloCheckFlag,"
        strSQL = strSQL & "EstimatedCntrLoadDate,"
        strSQL = strSQL & "CntrLoadDate,"
        strSQL = strSQL & "USDAmount,"
        strSQL = strSQL & "OFPaidFlag,"
        strSQL = strSQL & "DGSubmitDate,"
        strSQL = strSQL & "ReceiveCustomDocDate,"
        strSQL = strSQL & "SOCheckDate,"
        strSQL = strSQL & "ExchangeBLDate,"
        strSQL = strSQL & "ExchangeEquipmentListDate,"
        strSQL = strSQL & "EstimateLoadDate,"
        strSQL = strSQL & "DeliveryPlantDate,"
        strSQL = strSQL & "ActualLoadDate,"
        strSQL = strSQL & "EnterPortDate,"
        strSQL = strSQL & "AcceptDate,"
        strSQL = strSQL & "ContainerLoadDate,"
        strSQL = strSQL & "DamageRemark,"
        strSQL = strSQL & "ContraLoadDate,"
        strSQL = strSQL & "ContainerNO,"
        strSQL = strSQL & "ReceiveCustomsDocs,"
        strSQL = strSQL & "CompleteDocsDate,"
        strSQL = strSQL & "EstimatedCustomsDeclarationDate,"
        strSQL = strSQL & "SendCustomsDocsDate,"
        strSQL = strSQL & "SendExchangeBLDate,"
        strSQL = strSQL & "ReceiveCustomsdocsDate,"
        strSQL = strSQL & "BLReceiveDate,"
        strSQL = strSQL & "ExchangCICDate,"
        strSQL = strSQL & "CompleteCIC,"
        strSQL = strSQL & "SOCheckTwoDate,"
        strSQL = strSQL & "DocsRemark,"
        strSQL = strSQL & "CheckDocsDate,"
        strSQL = strSQL & "QuarantinedeclarationDate,"
        strSQL = strSQL & "CustomsclearanceDate,"
        strSQL = strSQL & "CustomsDeclarationDate,"
        strSQL = strSQL & "InformCIQDate,"
        strSQL = strSQL & "CompleteCIQDate,"
        strSQL = strSQL & "InformCustomsInspectionDate,"
        strSQL = strSQL & "CompleteCustomsInspectionDate,"
        strSQL = strSQL & "CICReleaseDate,"
        strSQL = strSQL & "CustomsReleaseDate,"
        strSQL = strSQL & "SecondCustomsReleaseDate,"
        strSQL = strSQL & "PreRecordedSingleDeclaration,"
        strSQL = strSQL & "DummyTaxBillDate,"
        strSQL = strSQL & "TaxPaymentDate,"
        strSQL = strSQL & "TaxRelease,"
        strSQL = strSQL & "CancelCustomsInformationDate,"
        strSQL = strSQL & "ReDeclarationDate,"
        strSQL = strSQL & "PreRecordSingleDate,"
        strSQL = strSQL & "SendPreRecordSingleDate,"
        strSQL = strSQL & "SendCIQTickertDate,"
        strSQL = strSQL & "SendBLDate,"
        strSQL = strSQL & "ReturenTaxDate,"
        strSQL = strSQL & "Remark,"
        strSQL = strSQL & "TerminalInDate,"
        strSQL = strSQL & "ReceiveBLDate,"
        strSQL = strSQL & "ReceiveDate,"
        strSQL = strSQL & "EstimateDeliveryDate,"
        strSQL = strSQL & "CarrierNO,"
        strSQL = strSQL & "RG,"
        strSQL = strSQL & "SendBLTwoDate,"
        strSQL = strSQL & "ETD,"
        strSQL = strSQL & "ETA,"
        strSQL = strSQL & "ATD,"
        strSQL = strSQL & "ATA,"
        strSQL = strSQL & "PODCNTRReturnDate,"
        strSQL = strSQL & "BookingQuantity,"
        strSQL = strSQL & "CANCEL,"
        strSQL = strSQL & "ChangeBKGFlag,"
        strSQL = strSQL & "CauseForCancelBKGFlag,"
        strSQL = strSQL & "RemarkNote,"
        strSQL = strSQL & "COOFlag,"
        strSQL = strSQL & "ReceiveBLTwoDate,"
        strSQL = strSQL & "CIQCompleteDate,"
        strSQL = strSQL & "ArriveWHDate,"
        strSQL = strSQL & "ReturnContainerDate,"
        strSQL = strSQL & "DetentionFee,"
        strSQL = strSQL & "RepairContainer,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "SubmitInformationDate,"
        ' Last column name, with no trailing comma.
        strSQL = strSQL & "SubmitInfoDate"
        ' Values follow in the order of the names above, starting with WWLNO.
        strSQL = strSQL & ") Values("
        ' Text values are quoted after SB_FormatSQLString.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWWLNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPONO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipmentNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDNNO) & "',"
        ' Integer codes and flags are appended bare, so -1 is written for a cleared code.
        strSQL = strSQL & lShipmentType & ","
        strSQL = strSQL & lShipmentModelType & ","
        strSQL = strSQL & lBLType & ","
        strSQL = strSQL & lIncotermType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCOONO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrier) & "',"
        strSQL = strSQL & lRGType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOL) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOD) & "',"
        ' Dates are quoted in yyyy-MM-dd HH:mm:ss, so an unset date inserts '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtRETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtRETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lComodityType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGClassfication) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerType) & "',"
        ' Decimal amounts are appended bare, with 0 for a cleared value.
        strSQL = strSQL & cContainerAmount & ","
        strSQL = strSQL & cQuantity & ","
        strSQL = strSQL & cGW & ","
        strSQL = strSQL & cNW & ","
        strSQL = strSQL & cVolume & ","
        strSQL = strSQL & "'" & Format(dtCargoReadyDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReceiveBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInputDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtBKGDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPort) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLane) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBookingNO) & "',"
        strSQL = strSQL & "'" & Format(dtBKGConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNO) & "',"
        strSQL = strSQL & lPreAlloCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtEstimatedCntrLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCntrLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cUSDAmount & ","
        strSQL = strSQL & lOFPaidFlag & ","
        strSQL = strSQL & "'" & Format(dtDGSubmitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReceiveCustomDocDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSOCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExchangeBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExchangeEquipmentListDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtEstimateLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtDeliveryPlantDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtActualLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtEnterPortDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtAcceptDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtContainerLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDamageRemark) & "',"
        strSQL = strSQL & "'" & Format(dtContraLoadDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerNO) & "',"
        strSQL = strSQL & "'" & Format(dtReceiveCustomsDocs, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCompleteDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtEstimatedCustomsDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendCustomsDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendExchangeBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReceiveCustomsdocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtBLReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtExchangCICDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCompleteCIC, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSOCheckTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocsRemark) & "',"
        strSQL = strSQL & "'" & Format(dtCheckDocsDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtQuarantinedeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomsclearanceDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomsDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInformCIQDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCompleteCIQDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtInformCustomsInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCompleteCustomsInspectionDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCICReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCustomsReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSecondCustomsReleaseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPreRecordedSingleDeclaration) & "',"
        strSQL = strSQL & "'" & Format(dtDummyTaxBillDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTaxPaymentDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTaxRelease, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCancelCustomsInformationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReDeclarationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtPreRecordSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendPreRecordSingleDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendCIQTickertDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtSendBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReturenTaxDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemark) & "',"
        strSQL = strSQL & "'" & Format(dtTerminalInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReceiveBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtEstimateDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRG) & "',"
        strSQL = strSQL & "'" & Format(dtSendBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtPODCNTRReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cBookingQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCANCEL) & "',"
        strSQL = strSQL & lChangeBKGFlag & ","
        strSQL = strSQL & lCauseForCancelBKGFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemarkNote) & "',"
        strSQL = strSQL & lCOOFlag & ","
        strSQL = strSQL & "'" & Format(dtReceiveBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCIQCompleteDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveWHDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtReturnContainerDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cDetentionFee & ","
        strSQL = strSQL & cRepairContainer & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & Format(dtSubmitInformationDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Last value, with no trailing comma, matching the last name SubmitInfoDate.
        strSQL = strSQL & "'" & Format(dtSubmitInfoDate, "yyyy-MM-dd HH:mm:ss") & "'"
        ' Closes the Values list. The statement is then passed to DB_GetInsertID by SaveToDB.
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ' ---------------------------------------------------------------------
    ' Function Name: ClearData
    ' Description:
    '   Reset all data
    ' ---------------------------------------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The status is reset first, and the direct field writes below bypass the setters, so
        ' ChangeObjStatus never runs and the object ends New. ErrorMessage is not reset here.
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        ' -1 marks that there is no key. LoadFromDB, CopyFromDB and Delete all treat a negative
        ' key as absent.
        lReportID = -1
        ' Strings become empty, Integer codes and flags -1, Decimals 0 and Dates 1900-01-01. These
        ' are the values GetInsertSQL writes for anything a caller leaves unset.
        strWWLNO = ""
        strPONO = ""
        strShipmentNO = ""
        strDNNO = ""
        ' Integer codes get -1 rather than 0, keeping an unset code apart from a real 0.
        lShipmentType = -1
        lShipmentModelType = -1
        lBLType = -1
        lIncotermType = -1
        strCOONO = ""
        strCarrier = ""
        lRGType = -1
        strPOL = ""
        strPOD = ""
        ' CDate converts the literal text '1900-01-01' to a Date on each call.
        dtRETD = CDate("1900-01-01")
        dtRETA = CDate("1900-01-01")
        lComodityType = -1
        strDGClassfication = ""
        strUNCode = ""
        strContainerType = ""
        ' Decimal amounts reset to 0, not -1.
        cContainerAmount = 0
        cQuantity = 0
        cGW = 0
        cNW = 0
        cVolume = 0
        dtCargoReadyDate = CDate("1900-01-01")
        dtReceiveBKGDate = CDate("1900-01-01")
        dtInputDate = CDate("1900-01-01")
        dtSendBKGDate = CDate("1900-01-01")
        dtBKGDate = CDate("1900-01-01")
        strPort = ""
        strLane = ""
        strVessel = ""
        strBookingNO = ""
        dtBKGConfirmDate = CDate("1900-01-01")
        strBLNO = ""
        strHBLNO = ""
        lPreAlloCheckFlag = -1
        dtEstimatedCntrLoadDate = CDate("1900-01-01")
        dtCntrLoadDate = CDate("1900-01-01")
        cUSDAmount = 0
        lOFPaidFlag = -1
        dtDGSubmitDate = CDate("1900-01-01")
        dtReceiveCustomDocDate = CDate("1900-01-01")
        dtSOCheckDate = CDate("1900-01-01")
        dtExchangeBLDate = CDate("1900-01-01")
        dtExchangeEquipmentListDate = CDate("1900-01-01")
        dtEstimateLoadDate = CDate("1900-01-01")
        dtDeliveryPlantDate = CDate("1900-01-01")
        dtActualLoadDate = CDate("1900-01-01")
        dtEnterPortDate = CDate("1900-01-01")
        dtAcceptDate = CDate("1900-01-01")
        dtContainerLoadDate = CDate("1900-01-01")
        strDamageRemark = ""
        dtContraLoadDate = CDate("1900-01-01")
        strContainerNO = ""
        dtReceiveCustomsDocs = CDate("1900-01-01")
        dtCompleteDocsDate = CDate("1900-01-01")
        dtEstimatedCustomsDeclarationDate = CDate("1900-01-01")
        dtSendCustomsDocsDate = CDate("1900-01-01")
        dtSendExchangeBLDate = CDate("1900-01-01")
        dtReceiveCustomsdocsDate = CDate("1900-01-01")
        dtBLReceiveDate = CDate("1900-01-01")
        dtExchangCICDate = CDate("1900-01-01")
        dtCompleteCIC = CDate("1900-01-01")
        dtSOCheckTwoDate = CDate("1900-01-01")
        strDocsRemark = ""
        dtCheckDocsDate = CDate("1900-01-01")
        dtQuarantinedeclarationDate = CDate("1900-01-01")
        dtCustomsclearanceDate = CDate("1900-01-01")
        dtCustomsDeclarationDate = CDate("1900-01-01")
        dtInformCIQDate = CDate("1900-01-01")
        dtCompleteCIQDate = CDate("1900-01-01")
        dtInformCustomsInspectionDate = CDate("1900-01-01")
        dtCompleteCustomsInspectionDate = CDate("1900-01-01")
        dtCICReleaseDate = CDate("1900-01-01")
        dtCustomsReleaseDate = CDate("1900-01-01")
        dtSecondCustomsReleaseDate = CDate("1900-01-01")
        strPreRecordedSingleDeclaration = ""
        dtDummyTaxBillDate = CDate("1900-01-01")
        dtTaxPaymentDate = CDate("1900-01-01")
        dtTaxRelease = CDate("1900-01-01")
        dtCancelCustomsInformationDate = CDate("1900-01-01")
        dtReDeclarationDate = CDate("1900-01-01")
        dtPreRecordSingleDate = CDate("1900-01-01")
        dtSendPreRecordSingleDate = CDate("1900-01-01")
        dtSendCIQTickertDate = CDate("1900-01-01")
        dtSendBLDate = CDate("1900-01-01")
        dtReturenTaxDate = CDate("1900-01-01")
        strRemark = ""
        dtTerminalInDate = CDate("1900-01-01")
        dtReceiveBLDate = CDate("1900-01-01")
        dtReceiveDate = CDate("1900-01-01")
        dtEstimateDeliveryDate = CDate("1900-01-01")
        strCarrierNO = ""
        strRG = ""
        dtSendBLTwoDate = CDate("1900-01-01")
        dtETD = CDate("1900-01-01")
        dtETA = CDate("1900-01-01")
        dtATD = CDate("1900-01-01")
        dtATA = CDate("1900-01-01")
        dtPODCNTRReturnDate = CDate("1900-01-01")
        cBookingQuantity = 0
        ' CANCEL resets to the empty string, like the other String columns.
        strCANCEL = ""
        lChangeBKGFlag = -1
        lCauseForCancelBKGFlag = -1
        strRemarkNote = ""
        lCOOFlag = -1
        dtReceiveBLTwoDate = CDate("1900-01-01")
        dtCIQCompleteDate = CDate("1900-01-01")
        dtArriveWHDate = CDate("1900-01-01")
        dtReturnContainerDate = CDate("1900-01-01")
        cDetentionFee = 0
        cRepairContainer = 0
        strNote = ""
        dtSubmitInformationDate = CDate("1900-01-01")
        dtSubmitInfoDate = CDate("1900-01-01")

    End Sub

    ' ---------------------------------------------------------------------
    ' Function Name: SetDefaultNew
    ' Description:
    '   Set default value for new
    ' ---------------------------------------------------------------------
    Private Sub SetDefaultNew()
        ' The constructor's only step, so a new object is exactly a cleared one.
        ClearData()
    End Sub

    ' ---------------------------------------------------------------------
    ' Function Name: ChangeObjStatus
    ' Description:
    '   Change object's status
    ' ---------------------------------------------------------------------
    Private Sub ChangeObjStatus()
        ' Only a Copied object changes, becoming Modified. New stays New so it still inserts, and
        ' Modified stays Modified. Empty is left alone, so edits to an Empty object never make it
        ' savable.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusModified
            Case SysObjStatusConstants.SysObjStatusCopied
                lObjStatus = SysObjStatusConstants.SysObjStatusModified
            Case SysObjStatusConstants.SysObjStatusEmpty
        End Select
    End Sub
End Class
