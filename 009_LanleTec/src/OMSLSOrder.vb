' Maps one row of the OMSLSOrder table onto private fields and moves it between memory and the
' database. LoadFromDB reads a row through the private LoadDataFromDB and marks the object loaded,
' the property setters move a loaded object into the update state, and SaveToDB turns that state
' into an INSERT from GetInsertSQL or an UPDATE from GetUpdateSQL. CopyFromDB and Delete reuse the
' same read path, and ClearData resets everything to the empty new state the constructor starts
' from. lObjStatus, lOMSLSOrderID and strErrorMsg are shared by all of these methods, and the
' service passed to SetService must be connected before any of them reaches the database.
Option Strict Off
Option Explicit On
''' <summary>
''' Business object for one OMSLSOrder row. Setters mark it dirty, LoadFromDB and CopyFromDB fill
''' it, and SaveToDB picks insert, update or nothing from lObjStatus. All database access goes
''' through G_objService, so SetService must have been given a connected service first.
''' </summary>
Public Class OMSLSOrder
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that decides SaveToDB's action. NewItem inserts, UpdateItem updates, and
    ''' Load writes nothing. Any other value makes SaveToDB fail.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text is appended here rather than replaced at each error label. ErrorMessage can
    ''' therefore hold text from more than one failed call.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 means no database row. ClearData sets it, and CopyFromDB and Delete leave it that way. A
    ''' positive value comes only from LoadFromDB or from the insert in SaveToDB.
    ''' </summary>
    Private lOMSLSOrderID As Integer
    ''' <summary>
    ''' QuantityCount is held as an Integer, while QtyCount below is a Decimal. They map to two
    ''' different columns, and nothing in this class copies one into the other, so a caller must set
    ''' each one it wants stored.
    ''' </summary>
    Private lQuantityCount As Integer
    ''' <summary>
    ''' WeightCount and WtCount are independent Decimals, and so are VolumnCount and VolCount. Each
    ''' one is read from, and written back to, its own column of the same name.
    ''' </summary>
    Private cWeightCount As Decimal
    Private cVolumnCount As Decimal
    Private strCargoNameC As String
    Private strLSOrderCode As String
    Private strPOSONo As String
    Private strMakingPersonNo As String
    ''' <summary>
    ''' Every Date field starts at the 1900 value that ClearData assigns, never at Date's own
    ''' default. A date the caller leaves alone therefore still goes out as a quoted timestamp in
    ''' both SQL builders.
    ''' </summary>
    Private dtMakingDate As Date
    Private strCustomerNo As String
    Private strLatestPersonNo As String
    Private dtLatestDate As Date
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strMail As String
    ''' <summary>
    ''' Integer code fields such as this one are stored, compared and written as plain numbers. This
    ''' class gives no meaning to any value and accepts any Integer, negatives included, without a
    ''' check.
    ''' </summary>
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private lCargoType As Integer
    Private lAsignType As Integer
    Private strLodportNo As String
    Private strDevportNo As String
    Private dtETDDate As Date
    Private dtETADate As Date
    Private cQtyCount As Decimal
    Private cWtCount As Decimal
    Private cVolCount As Decimal
    Private strLSOPNo As String
    Private strSalesNo As String
    Private strDepartmentNo As String
    Private strOPDepNo As String
    Private strShipperNo As String
    Private strShipper As String
    Private strConsigneeNo As String
    Private strConsignee As String
    Private strNotifier As String
    Private strMark As String
    Private strCargoName As String
    Private strWMSNote As String
    Private strBookingNote As String
    Private strCustomsNote As String
    Private strTrkNote As String
    Private strTepNote As String
    Private lHBLPayType As Integer
    Private lTradeModeType As Integer
    Private lHMstPayModeType As Integer
    Private lSupplyType As Integer
    Private strContactorNo As String
    Private strContactor1No As String
    Private strContactor1 As String
    Private strTel1 As String
    Private strFax1 As String
    Private strMail1 As String
    Private strContactor2No As String
    Private strContactor2 As String
    Private strTel2 As String
    Private strFax2 As String
    Private strMail2 As String
    Private strContactor3No As String
    Private strContactor3 As String
    Private strTel3 As String
    Private strFax3 As String
    Private strMail3 As String
    Private dtDeliveryDate As Date
    Private cSmallNum As Decimal
    Private lOverType As Integer
    Private strOPNote As String
    Private strPerSize As String
    Private strPackageNo As String
    Private lArrCargoType As Integer
    Private strActShipperNo As String
    Private strAgentNO As String
    Private strMiddlePortNo As String
    Private lInsurance As Integer
    Private lLineFlag As Integer
    Private lCustomType As Integer
    ''' <summary>
    ''' lRadomFile and lRadomFileFlag are separate fields with separate columns and separate
    ''' setters, so changing one does not touch the other.
    ''' </summary>
    Private lRadomFile As Integer
    Private strOPSessionNo As String
    Private strHOPNo As String
    Private strOPDep1No As String
    Private lSuperFlag As Integer
    ''' <summary>
    ''' The lower-case prefix is used by the property, the column name and this field alike. All
    ''' three line up only by that exact spelling.
    ''' </summary>
    Private lchkObjTypeIdx As Integer
    Private lRadomFileFlag As Integer
    ''' <summary>
    ''' The isX flags are Integers, not Booleans. 1 and -1 are different values here, so switching
    ''' between them counts as a change, and each is written to the database as typed.
    ''' </summary>
    Private lisCon As Integer
    Private lisTruck As Integer
    Private lisDanger As Integer
    Private lisCustom As Integer
    Private lisAbroadTruck As Integer
    Private lisStock As Integer
    Private strCustomerCode As String
    Private lFCLFlag As Integer
    Private lOMSTransModeType As Integer
    Private strShiprevotionNo As String
    Private strSmallPackageNo As String
    Private strShipperAddress As String
    Private strConsigneeAddress As String
    Private strNotifierAddress As String
    Private strActShipperAddress As String
    Private strActConsigneeAddress As String
    Private strActNotifierAddress As String
    Private strActNotifierNo As String
    Private strDepPortNo As String
    Private strFinPortName As String
    Private lTransType As Integer
    ''' <summary>
    ''' dtToStandingDate and strToStanding are unrelated fields for the ToStandingDate and
    ''' ToStanding columns. One holds a Date and the other free text.
    ''' </summary>
    Private dtToStandingDate As Date
    Private strBroken As String
    Private cReachQuantity As Decimal
    Private strPlatformIm As String
    Private dtSignForDate As Date
    Private strDistributionNo As String
    Private cDistributionQty As Decimal
    Private cOrderResidue As Decimal
    Private strFreightRecord As String
    Private strFreightRecordNo As String
    Private dtFreightRecordDate As Date
    Private strLianSuNo As String
    Private strNote As String
    Private strNote2 As String
    Private dtOverDate As Date
    Private strZTContractNo As String
    Private strModel As String
    Private cSignedQuantity As Decimal
    Private dtShipperDate As Date
    Private strWagonNo As String
    Private cShipperQuantity As Decimal
    Private strToStanding As String
    Private strWagonTracking As String
    Private strShipperContractCode As String
    Private strConsigneeContractCode As String
    Private cRcvQtyCount As Decimal
    ''' <summary>
    ''' lMKHBLType comes last in every list the class builds: the last column read, the last SET
    ''' item, the last INSERT column and value, and the last field ClearData resets. A new field has
    ''' to be added to all of those lists and given a property.
    ''' </summary>
    Private lMKHBLType As Integer

    ''' <summary>
    ''' A fresh instance starts as an empty NewItem with ID -1, so saving it without a load inserts
    ''' a new row.
    ''' </summary>
    Public Sub New()

        ' SetDefaultNew only forwards to ClearData, so the reset values there are also the
        ' starting values of a new instance. The constructor assigns no service, so SetService has
        ' to run before LoadFromDB, SaveToDB, Delete or either SQL builder, because all of them
        ' call through G_objService.
        Call SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Returns False and keeps the service it already had when objSvc is not connected. Callers
    ''' must check the result before using any DB method.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A Nothing objSvc makes this read raise a NullReferenceException. SetService has no error
        ' handler, so that exception reaches the caller instead of becoming False.
        If objSvc.DB_IsConnect Then
            ' Only the connection state at this moment is checked. LoadFromDB, SaveToDB and Delete
            ' check DB_IsConnect again before their own work, while LoadDataFromDB and the two SQL
            ' builders use the service without checking.
            G_objService = objSvc
            SetService = True
        Else
            ' False is the only sign that the service was refused, because no text is written to
            ' ErrorMessage.
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus and directly changes what SaveToDB will do. For
    ''' example, forcing Load makes SaveToDB skip all pending edits.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)

            ' Assigning the current status is a no-op.
            If lObjStatus = Value Then Exit Property

            ' Any status value is accepted. For example, setting NewItem on a loaded object makes
            ' the next SaveToDB insert a second row with the same field values and then replace
            ' lOMSLSOrderID with the new key, while the original row stays unchanged. Setting
            ' UpdateItem forces a full UPDATE even when no field changed.
            lObjStatus = Value

        End Set
    End Property

    ''' <summary>
    ''' Text assigned before a jump to an error label replaces what was there, and the runtime error
    ''' text is then added to it. No method here sets it back to empty, so a caller should read it
    ''' right after a method returns False rather than expect it to be empty after a success.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the key never marks the object dirty, because the key is not part of the SET or
    ''' VALUES lists. It is only used as the target of the UPDATE's WHERE clause.
    ''' </summary>
    Public Property OMSLSOrderID() As Integer
        Get
            OMSLSOrderID = lOMSLSOrderID
        End Get
        Set(ByVal Value As Integer)
            ' Assigning a key loads nothing. The usual sequence is to set the key and then call
            ' LoadFromDB with no argument, which falls back to this value. On a NewItem object the
            ' insert overwrites whatever key was set. On an UpdateItem object a changed key makes
            ' the UPDATE rewrite the row it now names with this object's fields.
            lOMSLSOrderID = Value
        End Set
    End Property

    ''' <summary>
    ''' This setter pattern is shared by every data property below. An equal value exits early, and
    ''' only a real change calls ChangeObjStatus.
    ''' </summary>
    Public Property QuantityCount() As Integer
        Get
            QuantityCount = lQuantityCount
        End Get
        Set(ByVal Value As Integer)
            ' Re-assigning the loaded value leaves a Load object in Load, so SaveToDB does not
            ' issue a needless UPDATE.
            If lQuantityCount = Value Then Exit Property

            lQuantityCount = Value
            ' Moves Load to UpdateItem. NewItem, UpdateItem and Obsolete are left as they are.
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WeightCount() As Decimal
        Get
            WeightCount = cWeightCount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality ignores trailing zeros. With 12.5 stored, assigning 12.50 exits
            ' here and the stored value keeps its original scale, and that stored form is what the
            ' SQL builders print.
            If cWeightCount = Value Then Exit Property

            cWeightCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VolumnCount() As Decimal
        Get
            VolumnCount = cVolumnCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolumnCount = Value Then Exit Property

            ' VolumnCount and VolCount are written to different columns, so setting this one
            ' leaves VolCount as it was.
            cVolumnCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoNameC() As String
        Get
            CargoNameC = strCargoNameC
        End Get
        Set(ByVal Value As String)
            ' VB string equality treats Nothing and an empty string as equal, so assigning Nothing
            ' to a field holding "" exits here without dirtying the object. Unless the project
            ' sets Option Compare Text, the comparison is binary, so a change in letter case alone
            ' counts as a change.
            If strCargoNameC = Value Then Exit Property

            ' A Nothing assigned over a non-empty value is stored as Nothing. That is what
            ' SB_FormatSQLString receives when either SQL builder quotes this field.
            strCargoNameC = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LSOrderCode() As String
        Get
            LSOrderCode = strLSOrderCode
        End Get
        Set(ByVal Value As String)
            ' Nothing in this class checks the code for uniqueness or format. Two objects holding
            ' the same value can each be inserted by SaveToDB.
            If strLSOrderCode = Value Then Exit Property

            strLSOrderCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property POSONo() As String
        Get
            POSONo = strPOSONo
        End Get
        Set(ByVal Value As String)
            If strPOSONo = Value Then Exit Property

            strPOSONo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property

            strMakingPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date equality includes the time of day, so changing only the hour of a loaded
            ' MakingDate still moves the object to UpdateItem.
            If dtMakingDate = Value Then Exit Property

            ' The class never fills MakingDate itself. An inserted row gets whatever the caller
            ' set, or the 1900 value from ClearData when nothing was set.
            dtMakingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo = Value Then Exit Property

            strCustomerNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            ' SaveToDB does not stamp LatestPersonNo or LatestDate. Both are written exactly as
            ' last assigned, so a caller that wants them current has to set them before saving.
            If strLatestPersonNo = Value Then Exit Property

            strLatestPersonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate = Value Then Exit Property

            dtLatestDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor() As String
        Get
            Contactor = strContactor
        End Get
        Set(ByVal Value As String)
            ' Contactor and ContactorNo are separate fields with their own columns, and setting
            ' one leaves the other unchanged. The same holds for the numbered contact fields
            ' further down.
            If strContactor = Value Then Exit Property

            strContactor = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(ByVal Value As String)
            If strTel = Value Then Exit Property

            strTel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = strFax
        End Get
        Set(ByVal Value As String)
            If strFax = Value Then Exit Property

            strFax = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Mail() As String
        Get
            Mail = strMail
        End Get
        Set(ByVal Value As String)
            If strMail = Value Then Exit Property

            strMail = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Integer codes such as this one are written unquoted and without a range check. A value of
    ''' -3, for example, becomes AirSeaType =-3 in the UPDATE and -3 in the INSERT.
    ''' </summary>
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType = Value Then Exit Property

            lAirSeaType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType = Value Then Exit Property

            lImExType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoType() As Integer
        Get
            CargoType = lCargoType
        End Get
        Set(ByVal Value As Integer)
            If lCargoType = Value Then Exit Property

            lCargoType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AsignType() As Integer
        Get
            AsignType = lAsignType
        End Get
        Set(ByVal Value As Integer)
            If lAsignType = Value Then Exit Property

            lAsignType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LodportNo() As String
        Get
            LodportNo = strLodportNo
        End Get
        Set(ByVal Value As String)
            If strLodportNo = Value Then Exit Property

            ' LodportNo and DevportNo sit beside DepPortNo, MiddlePortNo and FinPortName as five
            ' independent port fields, and this class does not relate any of them to the others.
            strLodportNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DevportNo() As String
        Get
            DevportNo = strDevportNo
        End Get
        Set(ByVal Value As String)
            If strDevportNo = Value Then Exit Property

            strDevportNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ETDDate() As Date
        Get
            ETDDate = dtETDDate
        End Get
        Set(ByVal Value As Date)
            ' No order between ETDDate and ETADate is enforced. Each setter compares only against
            ' its own old value, so an arrival date before the departure date is stored as given.
            If dtETDDate = Value Then Exit Property

            dtETDDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ETADate() As Date
        Get
            ETADate = dtETADate
        End Get
        Set(ByVal Value As Date)
            If dtETADate = Value Then Exit Property

            dtETADate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property QtyCount() As Decimal
        Get
            QtyCount = cQtyCount
        End Get
        Set(ByVal Value As Decimal)
            ' QtyCount is a Decimal and can hold fractions, unlike QuantityCount. Assigning 3 here
            ' over a stored 3.0 exits early because the two are equal as Decimals.
            If cQtyCount = Value Then Exit Property

            cQtyCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WtCount() As Decimal
        Get
            WtCount = cWtCount
        End Get
        Set(ByVal Value As Decimal)
            If cWtCount = Value Then Exit Property

            cWtCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property VolCount() As Decimal
        Get
            VolCount = cVolCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolCount = Value Then Exit Property

            cVolCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LSOPNo() As String
        Get
            LSOPNo = strLSOPNo
        End Get
        Set(ByVal Value As String)
            If strLSOPNo = Value Then Exit Property

            strLSOPNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo = Value Then Exit Property

            strSalesNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property

            strDepartmentNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OPDepNo() As String
        Get
            OPDepNo = strOPDepNo
        End Get
        Set(ByVal Value As String)
            If strOPDepNo = Value Then Exit Property

            strOPDepNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            ShipperNo = strShipperNo
        End Get
        Set(ByVal Value As String)
            ' ShipperNo, Shipper and ShipperAddress are three separate fields and columns. Setting
            ' the number does not look up or change the name or the address.
            If strShipperNo = Value Then Exit Property

            strShipperNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Shipper = strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper = Value Then Exit Property

            strShipper = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo = Value Then Exit Property

            strConsigneeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Consignee = strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee = Value Then Exit Property

            strConsignee = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Notifier = strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier = Value Then Exit Property

            strNotifier = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Mark() As String
        Get
            Mark = strMark
        End Get
        Set(ByVal Value As String)
            If strMark = Value Then Exit Property

            strMark = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CargoName() As String
        Get
            CargoName = strCargoName
        End Get
        Set(ByVal Value As String)
            ' CargoName and CargoNameC are separate text columns, and this class never copies one
            ' into the other.
            If strCargoName = Value Then Exit Property

            strCargoName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WMSNote() As String
        Get
            WMSNote = strWMSNote
        End Get
        Set(ByVal Value As String)
            If strWMSNote = Value Then Exit Property

            strWMSNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BookingNote() As String
        Get
            BookingNote = strBookingNote
        End Get
        Set(ByVal Value As String)
            If strBookingNote = Value Then Exit Property

            strBookingNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomsNote() As String
        Get
            CustomsNote = strCustomsNote
        End Get
        Set(ByVal Value As String)
            If strCustomsNote = Value Then Exit Property

            strCustomsNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TrkNote() As String
        Get
            TrkNote = strTrkNote
        End Get
        Set(ByVal Value As String)
            If strTrkNote = Value Then Exit Property

            strTrkNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TepNote() As String
        Get
            TepNote = strTepNote
        End Get
        Set(ByVal Value As String)
            ' TepNote is one of several free-text note fields, along with WMSNote, BookingNote,
            ' CustomsNote, TrkNote, OPNote, Note and Note2. Each is written to its own column.
            If strTepNote = Value Then Exit Property

            strTepNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property HBLPayType() As Integer
        Get
            HBLPayType = lHBLPayType
        End Get
        Set(ByVal Value As Integer)
            ' HBLPayType, TradeModeType, HMstPayModeType and SupplyType are plain Integer codes.
            ' They are compared by value and sent unquoted.
            If lHBLPayType = Value Then Exit Property

            lHBLPayType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TradeModeType() As Integer
        Get
            TradeModeType = lTradeModeType
        End Get
        Set(ByVal Value As Integer)
            If lTradeModeType = Value Then Exit Property

            lTradeModeType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property HMstPayModeType() As Integer
        Get
            HMstPayModeType = lHMstPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lHMstPayModeType = Value Then Exit Property

            lHMstPayModeType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SupplyType() As Integer
        Get
            SupplyType = lSupplyType
        End Get
        Set(ByVal Value As Integer)
            If lSupplyType = Value Then Exit Property

            lSupplyType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ContactorNo() As String
        Get
            ContactorNo = strContactorNo
        End Get
        Set(ByVal Value As String)
            If strContactorNo = Value Then Exit Property

            strContactorNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor1No() As String
        Get
            Contactor1No = strContactor1No
        End Get
        Set(ByVal Value As String)
            ' The three numbered contact sets repeat the same fields (number, name, telephone, fax
            ' and mail), each with its own column. Nothing keeps the sets in order or moves values
            ' between them.
            If strContactor1No = Value Then Exit Property

            strContactor1No = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor1() As String
        Get
            Contactor1 = strContactor1
        End Get
        Set(ByVal Value As String)
            If strContactor1 = Value Then Exit Property

            strContactor1 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Tel1() As String
        Get
            Tel1 = strTel1
        End Get
        Set(ByVal Value As String)
            If strTel1 = Value Then Exit Property

            strTel1 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Fax1() As String
        Get
            Fax1 = strFax1
        End Get
        Set(ByVal Value As String)
            If strFax1 = Value Then Exit Property

            strFax1 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Mail1() As String
        Get
            Mail1 = strMail1
        End Get
        Set(ByVal Value As String)
            If strMail1 = Value Then Exit Property

            strMail1 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor2No() As String
        Get
            Contactor2No = strContactor2No
        End Get
        Set(ByVal Value As String)
            If strContactor2No = Value Then Exit Property

            strContactor2No = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor2() As String
        Get
            Contactor2 = strContactor2
        End Get
        Set(ByVal Value As String)
            If strContactor2 = Value Then Exit Property

            strContactor2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Tel2() As String
        Get
            Tel2 = strTel2
        End Get
        Set(ByVal Value As String)
            If strTel2 = Value Then Exit Property

            strTel2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Fax2() As String
        Get
            Fax2 = strFax2
        End Get
        Set(ByVal Value As String)
            If strFax2 = Value Then Exit Property

            strFax2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Mail2() As String
        Get
            Mail2 = strMail2
        End Get
        Set(ByVal Value As String)
            If strMail2 = Value Then Exit Property

            strMail2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor3No() As String
        Get
            Contactor3No = strContactor3No
        End Get
        Set(ByVal Value As String)
            If strContactor3No = Value Then Exit Property

            strContactor3No = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Contactor3() As String
        Get
            Contactor3 = strContactor3
        End Get
        Set(ByVal Value As String)
            If strContactor3 = Value Then Exit Property

            strContactor3 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Tel3() As String
        Get
            Tel3 = strTel3
        End Get
        Set(ByVal Value As String)
            If strTel3 = Value Then Exit Property

            strTel3 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Fax3() As String
        Get
            Fax3 = strFax3
        End Get
        Set(ByVal Value As String)
            If strFax3 = Value Then Exit Property

            strFax3 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Mail3() As String
        Get
            Mail3 = strMail3
        End Get
        Set(ByVal Value As String)
            If strMail3 = Value Then Exit Property

            strMail3 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DeliveryDate() As Date
        Get
            DeliveryDate = dtDeliveryDate
        End Get
        Set(ByVal Value As Date)
            ' DeliveryDate is compared and stored with its time part. The SQL builders send hours,
            ' minutes and seconds, so a time set here is included in the statement.
            If dtDeliveryDate = Value Then Exit Property

            dtDeliveryDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SmallNum() As Decimal
        Get
            SmallNum = cSmallNum
        End Get
        Set(ByVal Value As Decimal)
            ' SmallNum is a Decimal like the other quantities and is printed unquoted by both SQL
            ' builders.
            If cSmallNum = Value Then Exit Property

            cSmallNum = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OverType() As Integer
        Get
            OverType = lOverType
        End Get
        Set(ByVal Value As Integer)
            If lOverType = Value Then Exit Property

            lOverType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OPNote() As String
        Get
            OPNote = strOPNote
        End Get
        Set(ByVal Value As String)
            If strOPNote = Value Then Exit Property

            strOPNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PerSize() As String
        Get
            PerSize = strPerSize
        End Get
        Set(ByVal Value As String)
            If strPerSize = Value Then Exit Property

            strPerSize = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PackageNo() As String
        Get
            PackageNo = strPackageNo
        End Get
        Set(ByVal Value As String)
            If strPackageNo = Value Then Exit Property

            strPackageNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ArrCargoType() As Integer
        Get
            ArrCargoType = lArrCargoType
        End Get
        Set(ByVal Value As Integer)
            If lArrCargoType = Value Then Exit Property

            lArrCargoType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ActShipperNo() As String
        Get
            ActShipperNo = strActShipperNo
        End Get
        Set(ByVal Value As String)
            If strActShipperNo = Value Then Exit Property

            strActShipperNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AgentNO() As String
        Get
            AgentNO = strAgentNO
        End Get
        Set(ByVal Value As String)
            If strAgentNO = Value Then Exit Property

            strAgentNO = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MiddlePortNo() As String
        Get
            MiddlePortNo = strMiddlePortNo
        End Get
        Set(ByVal Value As String)
            If strMiddlePortNo = Value Then Exit Property

            strMiddlePortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Insurance() As Integer
        Get
            Insurance = lInsurance
        End Get
        Set(ByVal Value As Integer)
            If lInsurance = Value Then Exit Property

            lInsurance = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LineFlag() As Integer
        Get
            LineFlag = lLineFlag
        End Get
        Set(ByVal Value As Integer)
            If lLineFlag = Value Then Exit Property

            lLineFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomType() As Integer
        Get
            CustomType = lCustomType
        End Get
        Set(ByVal Value As Integer)
            If lCustomType = Value Then Exit Property

            lCustomType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RadomFile() As Integer
        Get
            RadomFile = lRadomFile
        End Get
        Set(ByVal Value As Integer)
            ' RadomFile and RadomFileFlag are separate Integers with separate columns, and this
            ' setter leaves RadomFileFlag unchanged.
            If lRadomFile = Value Then Exit Property

            lRadomFile = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OPSessionNo() As String
        Get
            OPSessionNo = strOPSessionNo
        End Get
        Set(ByVal Value As String)
            If strOPSessionNo = Value Then Exit Property

            strOPSessionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property HOPNo() As String
        Get
            HOPNo = strHOPNo
        End Get
        Set(ByVal Value As String)
            If strHOPNo = Value Then Exit Property

            strHOPNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OPDep1No() As String
        Get
            OPDep1No = strOPDep1No
        End Get
        Set(ByVal Value As String)
            If strOPDep1No = Value Then Exit Property

            strOPDep1No = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SuperFlag() As Integer
        Get
            SuperFlag = lSuperFlag
        End Get
        Set(ByVal Value As Integer)
            If lSuperFlag = Value Then Exit Property

            lSuperFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property chkObjTypeIdx() As Integer
        Get
            chkObjTypeIdx = lchkObjTypeIdx
        End Get
        Set(ByVal Value As Integer)
            ' chkObjTypeIdx goes through the same dirty tracking as every other data field, so
            ' changing it on a loaded object also triggers a full-row UPDATE.
            If lchkObjTypeIdx = Value Then Exit Property

            lchkObjTypeIdx = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RadomFileFlag() As Integer
        Get
            RadomFileFlag = lRadomFileFlag
        End Get
        Set(ByVal Value As Integer)
            If lRadomFileFlag = Value Then Exit Property

            lRadomFileFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isCon() As Integer
        Get
            isCon = lisCon
        End Get
        Set(ByVal Value As Integer)
            ' The isX flags compare as Integers. Assigning -1 over a stored 1 is a change even
            ' though both are nonzero, and each value is written as it stands.
            If lisCon = Value Then Exit Property

            lisCon = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isTruck() As Integer
        Get
            isTruck = lisTruck
        End Get
        Set(ByVal Value As Integer)
            If lisTruck = Value Then Exit Property

            lisTruck = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isDanger() As Integer
        Get
            isDanger = lisDanger
        End Get
        Set(ByVal Value As Integer)
            If lisDanger = Value Then Exit Property

            lisDanger = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isCustom() As Integer
        Get
            isCustom = lisCustom
        End Get
        Set(ByVal Value As Integer)
            If lisCustom = Value Then Exit Property

            lisCustom = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isAbroadTruck() As Integer
        Get
            isAbroadTruck = lisAbroadTruck
        End Get
        Set(ByVal Value As Integer)
            If lisAbroadTruck = Value Then Exit Property

            lisAbroadTruck = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property isStock() As Integer
        Get
            isStock = lisStock
        End Get
        Set(ByVal Value As Integer)
            If lisStock = Value Then Exit Property

            lisStock = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode = Value Then Exit Property

            strCustomerCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FCLFlag() As Integer
        Get
            FCLFlag = lFCLFlag
        End Get
        Set(ByVal Value As Integer)
            ' FCLFlag is an Integer flag like the isX fields and is not restricted to 0 or 1.
            If lFCLFlag = Value Then Exit Property

            lFCLFlag = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OMSTransModeType() As Integer
        Get
            OMSTransModeType = lOMSTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lOMSTransModeType = Value Then Exit Property

            lOMSTransModeType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShiprevotionNo() As String
        Get
            ShiprevotionNo = strShiprevotionNo
        End Get
        Set(ByVal Value As String)
            If strShiprevotionNo = Value Then Exit Property

            strShiprevotionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SmallPackageNo() As String
        Get
            SmallPackageNo = strSmallPackageNo
        End Get
        Set(ByVal Value As String)
            If strSmallPackageNo = Value Then Exit Property

            strSmallPackageNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperAddress() As String
        Get
            ShipperAddress = strShipperAddress
        End Get
        Set(ByVal Value As String)
            ' Each party has a plain address field and an Act address field, such as
            ' ShipperAddress and ActShipperAddress. They are written to separate columns, and none
            ' is derived from another.
            If strShipperAddress = Value Then Exit Property

            strShipperAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeAddress() As String
        Get
            ConsigneeAddress = strConsigneeAddress
        End Get
        Set(ByVal Value As String)
            If strConsigneeAddress = Value Then Exit Property

            strConsigneeAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property NotifierAddress() As String
        Get
            NotifierAddress = strNotifierAddress
        End Get
        Set(ByVal Value As String)
            If strNotifierAddress = Value Then Exit Property

            strNotifierAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ActShipperAddress() As String
        Get
            ActShipperAddress = strActShipperAddress
        End Get
        Set(ByVal Value As String)
            If strActShipperAddress = Value Then Exit Property

            strActShipperAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ActConsigneeAddress() As String
        Get
            ActConsigneeAddress = strActConsigneeAddress
        End Get
        Set(ByVal Value As String)
            If strActConsigneeAddress = Value Then Exit Property

            strActConsigneeAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ActNotifierAddress() As String
        Get
            ActNotifierAddress = strActNotifierAddress
        End Get
        Set(ByVal Value As String)
            If strActNotifierAddress = Value Then Exit Property

            strActNotifierAddress = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ActNotifierNo() As String
        Get
            ActNotifierNo = strActNotifierNo
        End Get
        Set(ByVal Value As String)
            If strActNotifierNo = Value Then Exit Property

            strActNotifierNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DepPortNo() As String
        Get
            DepPortNo = strDepPortNo
        End Get
        Set(ByVal Value As String)
            If strDepPortNo = Value Then Exit Property

            strDepPortNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FinPortName() As String
        Get
            FinPortName = strFinPortName
        End Get
        Set(ByVal Value As String)
            If strFinPortName = Value Then Exit Property

            strFinPortName = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property TransType() As Integer
        Get
            TransType = lTransType
        End Get
        Set(ByVal Value As Integer)
            If lTransType = Value Then Exit Property

            lTransType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ToStandingDate() As Date
        Get
            ToStandingDate = dtToStandingDate
        End Get
        Set(ByVal Value As Date)
            ' ToStandingDate and ToStanding are unrelated in this class. One is a Date column and
            ' the other a text column, and setting either one leaves the other unchanged.
            If dtToStandingDate = Value Then Exit Property

            dtToStandingDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Broken() As String
        Get
            Broken = strBroken
        End Get
        Set(ByVal Value As String)
            ' Broken is text, not a number or a flag. Both SQL builders quote it like every other
            ' String field.
            If strBroken = Value Then Exit Property

            strBroken = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ReachQuantity() As Decimal
        Get
            ReachQuantity = cReachQuantity
        End Get
        Set(ByVal Value As Decimal)
            If cReachQuantity = Value Then Exit Property

            cReachQuantity = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property PlatformIm() As String
        Get
            PlatformIm = strPlatformIm
        End Get
        Set(ByVal Value As String)
            If strPlatformIm = Value Then Exit Property

            strPlatformIm = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SignForDate() As Date
        Get
            SignForDate = dtSignForDate
        End Get
        Set(ByVal Value As Date)
            If dtSignForDate = Value Then Exit Property

            dtSignForDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DistributionNo() As String
        Get
            DistributionNo = strDistributionNo
        End Get
        Set(ByVal Value As String)
            If strDistributionNo = Value Then Exit Property

            strDistributionNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property DistributionQty() As Decimal
        Get
            DistributionQty = cDistributionQty
        End Get
        Set(ByVal Value As Decimal)
            If cDistributionQty = Value Then Exit Property

            cDistributionQty = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OrderResidue() As Decimal
        Get
            OrderResidue = cOrderResidue
        End Get
        Set(ByVal Value As Decimal)
            If cOrderResidue = Value Then Exit Property

            ' OrderResidue is stored as given. Nothing here derives it from quantities such as
            ' DistributionQty, ReachQuantity or SignedQuantity, so a caller that changes those
            ' must update this too if the values should agree.
            cOrderResidue = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FreightRecord() As String
        Get
            FreightRecord = strFreightRecord
        End Get
        Set(ByVal Value As String)
            If strFreightRecord = Value Then Exit Property

            strFreightRecord = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FreightRecordNo() As String
        Get
            FreightRecordNo = strFreightRecordNo
        End Get
        Set(ByVal Value As String)
            If strFreightRecordNo = Value Then Exit Property

            strFreightRecordNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property FreightRecordDate() As Date
        Get
            FreightRecordDate = dtFreightRecordDate
        End Get
        Set(ByVal Value As Date)
            If dtFreightRecordDate = Value Then Exit Property

            dtFreightRecordDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property LianSuNo() As String
        Get
            LianSuNo = strLianSuNo
        End Get
        Set(ByVal Value As String)
            If strLianSuNo = Value Then Exit Property

            strLianSuNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note() As String
        Get
            Note = strNote
        End Get
        Set(ByVal Value As String)
            If strNote = Value Then Exit Property

            strNote = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Note2() As String
        Get
            Note2 = strNote2
        End Get
        Set(ByVal Value As String)
            If strNote2 = Value Then Exit Property

            strNote2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate = Value Then Exit Property

            dtOverDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ZTContractNo() As String
        Get
            ZTContractNo = strZTContractNo
        End Get
        Set(ByVal Value As String)
            If strZTContractNo = Value Then Exit Property

            strZTContractNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Model() As String
        Get
            Model = strModel
        End Get
        Set(ByVal Value As String)
            If strModel = Value Then Exit Property

            strModel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property SignedQuantity() As Decimal
        Get
            SignedQuantity = cSignedQuantity
        End Get
        Set(ByVal Value As Decimal)
            ' SignedQuantity, ShipperQuantity and RcvQtyCount are independent Decimals, and none
            ' of their setters changes another.
            If cSignedQuantity = Value Then Exit Property

            cSignedQuantity = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperDate() As Date
        Get
            ShipperDate = dtShipperDate
        End Get
        Set(ByVal Value As Date)
            If dtShipperDate = Value Then Exit Property

            dtShipperDate = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WagonNo() As String
        Get
            WagonNo = strWagonNo
        End Get
        Set(ByVal Value As String)
            If strWagonNo = Value Then Exit Property

            strWagonNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperQuantity() As Decimal
        Get
            ShipperQuantity = cShipperQuantity
        End Get
        Set(ByVal Value As Decimal)
            If cShipperQuantity = Value Then Exit Property

            cShipperQuantity = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ToStanding() As String
        Get
            ToStanding = strToStanding
        End Get
        Set(ByVal Value As String)
            If strToStanding = Value Then Exit Property

            strToStanding = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property WagonTracking() As String
        Get
            WagonTracking = strWagonTracking
        End Get
        Set(ByVal Value As String)
            If strWagonTracking = Value Then Exit Property

            strWagonTracking = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperContractCode() As String
        Get
            ShipperContractCode = strShipperContractCode
        End Get
        Set(ByVal Value As String)
            If strShipperContractCode = Value Then Exit Property

            strShipperContractCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeContractCode() As String
        Get
            ConsigneeContractCode = strConsigneeContractCode
        End Get
        Set(ByVal Value As String)
            If strConsigneeContractCode = Value Then Exit Property

            strConsigneeContractCode = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property RcvQtyCount() As Decimal
        Get
            RcvQtyCount = cRcvQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cRcvQtyCount = Value Then Exit Property

            cRcvQtyCount = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property MKHBLType() As Integer
        Get
            MKHBLType = lMKHBLType
        End Get
        Set(ByVal Value As Integer)
            ' Reassigning the same MKHBLType exits early, as every other setter does. This last
            ' property matches the last column in both SQL lists.
            If lMKHBLType = Value Then Exit Property

            lMKHBLType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Fills every field from the row with key lKey and marks the object Load. When lKey is omitted
    ''' or negative, the current OMSLSOrderID is used.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' With this handler in place, any runtime error below jumps to ErrLine, including a call
        ' on a G_objService that was never set. ErrLine clears the object and returns False
        ' instead of raising the error to the caller.
        On Error GoTo ErrLine

        ' Passing -1 or no argument reloads the current key. This re-reads the row and discards
        ' unsaved edits.
        If lKey < 0 Then lKey = lOMSLSOrderID
        ' With no usable key this returns False without setting a message and without clearing the
        ' fields.
        If lKey < 0 Then Exit Function

        ' The early exit above returns False because that is the default of an unassigned Boolean
        ' result. This line sets the same value explicitly for the paths that follow.
        LoadFromDB = False

        ' The connection is checked here before LoadDataFromDB issues its SELECT.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the private fields directly, so ChangeObjStatus never runs
            ' during the load. The status is set explicitly below instead.
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the row was read, so a failed load never leaves a
                ' key paired with another row's data.
                lOMSLSOrderID = lKey
                ' Example: LoadFromDB(42) on a fresh object reads row 42, stores 42 as the key and
                ' then falls through to the Load assignment below. A later LoadFromDB() on that
                ' object rereads row 42.
                LoadFromDB = True
            Else
                ' A missing row also ends up in ErrLine. That clears the object even though no
                ' runtime error was raised.
                GoTo ErrLine
            End If
        Else
            ' The message is assigned here, and ErrLine then appends whatever error text is
            ' current.
            strErrorMsg = "没有数据库联结!"
            ' This jump runs the same cleanup as a raised error, so a missing connection also
            ' wipes the object's current values.
            GoTo ErrLine
        End If

        ' Load is set last, so it holds only when the fields match a row just read.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c

        ' Leaving here is what keeps the freshly read fields. Falling through into ErrLine would
        ' clear them.
        Exit Function

ErrLine:
        ' Any failure resets the whole object to an empty NewItem with ID -1. Edits made before
        ' the call are lost even when the load did not succeed.
        Call ClearData(False)
        ' When reached by GoTo instead of a raised error, ErrorToString adds only the text of the
        ' current error, if any.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The result is set after ClearData. A caller that sees False therefore finds an empty
        ' NewItem with key -1 and the combined message in ErrorMessage.
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Turns a stored order into an unsaved copy. After a successful call SaveToDB inserts a new
    ''' row instead of updating the source.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' No error handler is installed here. The database work runs inside LoadFromDB, which
        ' catches its own errors and reports them through its return value.
        If lKey < 0 Then
            lKey = lOMSLSOrderID
        End If
        ' A negative key returns False and changes nothing.
        If lKey < 0 Then
            ' Exiting without assigning the result returns False, the Boolean default, and no
            ' field is touched.
            Exit Function
        ElseIf lKey = lOMSLSOrderID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c Then
            ' Example: with order 42 loaded, CopyFromDB() sets the key to -1 and the status to
            ' NewItem. The next SaveToDB inserts a new row and takes its key, while row 42 stays
            ' as it is.
            lOMSLSOrderID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            ' -1 marks the copy as having no row yet. If LoadFromDB failed, it has already cleared
            ' the object and this branch is skipped, so the function returns False.
            lOMSLSOrderID = -1
            ' This branch is reached, after a full read of that row, when lKey differs from the
            ' current key or when the object is not in Load.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c
            CopyFromDB = True
        End If

    End Function

    ''' <summary>
    ''' Writes pending state according to lObjStatus. Returns True on success or when nothing needs
    ''' writing, and False with ErrorMessage extended otherwise.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        ' Runtime errors here, such as a Nothing G_objService or a failure inside an SQL builder,
        ' go to ErrLine. Apart from the key replaced on the insert path, the fields, key and
        ' status stay as they were.
        On Error GoTo ErrLine

        Dim strSQL As String

        ' Every path that does not reach a True assignment returns False.
        SaveToDB = False

        ' Without a connection nothing is written and the status is kept, so the same save can be
        ' retried later.
        If Me.G_objService.DB_IsConnect Then

            ' The branch is chosen by lObjStatus alone, never by comparing the fields with the
            ' database. A row changed elsewhere since the load is therefore overwritten in full by
            ' the UPDATE.
            Select Case lObjStatus
                ' New object: every field is inserted and the database-generated key is taken
                ' back.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c
                    ' The INSERT carries every field, including untouched ones. An unset date goes
                    ' in as the 1900 value and an unset number as 0.
                    strSQL = GetInsertSQL
                    ' The returned value replaces the key even on failure. On that path the status
                    ' stays NewItem, so the next SaveToDB inserts again.
                    lOMSLSOrderID = Me.G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as a successful insert. Zero or a negative value
                    ' is reported as an insert error.
                    If lOMSLSOrderID > 0 Then
                        ' After the insert the object matches its new row. Further edits move it
                        ' to UpdateItem through ChangeObjStatus.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c
                        ' Example: a new object with LSOrderCode set is inserted and
                        ' DB_GetInsertID returns 57. The key becomes 57 and the status becomes
                        ' Load, so a second SaveToDB with no edits sends nothing.
                        SaveToDB = True
                    Else
                        ' This is assigned with =, so it replaces any earlier text before ErrLine
                        ' appends the runtime error text, if there is any.
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrLine
                    End If

                ' Loaded object with at least one real change: the full row is rewritten by key.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdateItem_c
                    strSQL = GetUpdateSQL
                    ' On failure the status stays UpdateItem, so the edits remain pending for
                    ' another attempt.
                    If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Example: after row 42 is loaded and Tel is changed, the status is
                        ' UpdateItem and this UPDATE ends with Where OMSLSOrderID =42. On success
                        ' the object returns to Load, so saving again is a no-op.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrLine

                    End If

                ' Nothing changed since the load or last save, so no SQL is sent and the call
                ' succeeds.
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c
                    ' No SQL is sent here even if the status was forced to Load through the
                    ' ObjStatus property while fields had changed.
                    SaveToDB = True

                ' Obsolete and any other status are refused instead of written.
                Case Else
                    ' An Obsolete object is refused here even though ChangeObjStatus let its
                    ' fields be edited, and nothing is written.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrLine
            End Select
        Else
            ' The connection test runs before the status is inspected, so an unconnected object
            ' reports this message whatever its status.
            strErrorMsg = "没有数据库联结!"
            GoTo ErrLine

        End If

        ' Skipping ErrLine keeps the True result that the chosen branch set.
        Exit Function

ErrLine:
        ' Unlike LoadFromDB's handler, this one does not call ClearData. The caller keeps every
        ' edited value and can retry once the cause is gone.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes the row with key lKey, or the current OMSLSOrderID when lKey is omitted or negative.
    ''' It acts on this instance: on success the object is left as an empty NewItem.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        ' As in SaveToDB, a runtime error jumps to ErrLine. The two early Exit Function paths
        ' below bypass it and set their message without any runtime error text.
        On Error GoTo ErrLine

        Dim strSQL As String

        ' Example: Delete() on an object holding order 42 deletes row 42. Delete(7) on the same
        ' object deletes row 7 instead, after reading row 7 into this object.
        If lKey < 0 Then lKey = lOMSLSOrderID
        ' No usable key: the message is assigned, not appended, and no database call is made.
        If lKey < 0 Then
            ' This path replaces ErrorMessage outright rather than appending to it.
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Confirms the row exists before deleting it. This also overwrites every field of this
        ' instance with that row's values, even when lKey is not the instance's own key.
        If Not LoadDataFromDB(lKey) Then
            ' Both a missing row and a failed read end here. After a failed read, LoadDataFromDB
            ' has already appended runtime error text, and this assignment replaces it with the
            ' fixed message.
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If

        ' The connection is checked only after the read above, which has already used the service.
        If Me.G_objService.DB_IsConnect Then

            ' lKey is an Integer, so the WHERE clause can only contain a number.
            strSQL = "Delete From OMSLSOrder Where OMSLSOrderID= " & lKey

            ' lKey is the key whose row was just read, so the statement deletes exactly the row
            ' whose fields now sit in this object.
            If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The NewItem status means a later SaveToDB would insert again rather than update
                ' a row that no longer exists.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c
                ' On the success path, ClearData below sets this same status again.
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrLine
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrLine
        End If

        ' Resets all fields and sets the key to -1, so nothing of the deleted row stays in memory
        ' after success.
        Call ClearData(False)

        ' This is reached only on success. If lKey named another order, this instance is cleared
        ' all the same and loses the order it held before the call.
        Exit Function

' On failure the fields keep the values read by LoadDataFromDB, and the key and status are not
' reset here.
ErrLine:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row with key lKey into the private fields without touching lObjStatus or
    ''' lOMSLSOrderID. Returns False when the row is missing or any field read fails.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        Dim rsTmp As ADODB.Recordset

        ' Any failure, including a query result that cannot be read, jumps to ErrLine. That label
        ' appends the error text and returns False but does not clear any field.
        On Error GoTo ErrLine

        ' Every column read below must exist in the result. A renamed or dropped column makes
        ' Fields() raise, and the load fails at that point.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From OMSLSOrder Where OMSLSOrderID= " & lKey, False)
        ' No matching row: returns False without adding to ErrorMessage.
        If rsTmp.EOF Then
            ' A missing row leaves every field exactly as it was, and the caller decides what
            ' follows. LoadFromDB then clears the object, while Delete keeps it and reports its
            ' own message.
            LoadDataFromDB = False
            Exit Function
        Else
            ' True is set before the fields are read. A failure part-way through jumps to ErrLine,
            ' which resets it to False, and the fields read up to that point keep their new
            ' values.
            LoadDataFromDB = True
        End If
        ' Only the first row of the result is used. Numeric columns go through SB_MyVal, text
        ' through SB_MyTrim and dates through DB_MyDate.
        lQuantityCount = G_objService.SB_MyVal(rsTmp.Fields("QuantityCount").Value)
        ' SB_MyVal feeds both Integer and Decimal fields, and its result is converted to each
        ' field's type on assignment, which Option Strict Off allows without an explicit cast. If
        ' the helper returns a wider type, a value too large for an Integer field raises an
        ' overflow that ends the load at ErrLine.
        cWeightCount = G_objService.SB_MyVal(rsTmp.Fields("WeightCount").Value)
        cVolumnCount = G_objService.SB_MyVal(rsTmp.Fields("VolumnCount").Value)
        strCargoNameC = G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
        strLSOrderCode = G_objService.SB_MyTrim(rsTmp.Fields("LSOrderCode").Value)
        strPOSONo = G_objService.SB_MyTrim(rsTmp.Fields("POSONo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        ' Whatever DB_MyDate returns, including for an empty column, is stored as it is. The
        ' setters later compare against that value.
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("CustomerNo").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strContactor = G_objService.SB_MyTrim(rsTmp.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(rsTmp.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(rsTmp.Fields("Fax").Value)
        strMail = G_objService.SB_MyTrim(rsTmp.Fields("Mail").Value)
        ' Each read looks up its column by name, so the order of these lines does not matter. They
        ' follow the field declarations only for readability.
        lAirSeaType = G_objService.SB_MyVal(rsTmp.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsTmp.Fields("ImExType").Value)
        lCargoType = G_objService.SB_MyVal(rsTmp.Fields("CargoType").Value)
        lAsignType = G_objService.SB_MyVal(rsTmp.Fields("AsignType").Value)
        strLodportNo = G_objService.SB_MyTrim(rsTmp.Fields("LodportNo").Value)
        strDevportNo = G_objService.SB_MyTrim(rsTmp.Fields("DevportNo").Value)
        dtETDDate = G_objService.DB_MyDate(rsTmp.Fields("ETDDate").Value)
        dtETADate = G_objService.DB_MyDate(rsTmp.Fields("ETADate").Value)
        cQtyCount = G_objService.SB_MyVal(rsTmp.Fields("QtyCount").Value)
        cWtCount = G_objService.SB_MyVal(rsTmp.Fields("WtCount").Value)
        cVolCount = G_objService.SB_MyVal(rsTmp.Fields("VolCount").Value)
        strLSOPNo = G_objService.SB_MyTrim(rsTmp.Fields("LSOPNo").Value)
        strSalesNo = G_objService.SB_MyTrim(rsTmp.Fields("SalesNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        strOPDepNo = G_objService.SB_MyTrim(rsTmp.Fields("OPDepNo").Value)
        strShipperNo = G_objService.SB_MyTrim(rsTmp.Fields("ShipperNo").Value)
        strShipper = G_objService.SB_MyTrim(rsTmp.Fields("Shipper").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeNo").Value)
        strConsignee = G_objService.SB_MyTrim(rsTmp.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(rsTmp.Fields("Notifier").Value)
        strMark = G_objService.SB_MyTrim(rsTmp.Fields("Mark").Value)
        strCargoName = G_objService.SB_MyTrim(rsTmp.Fields("CargoName").Value)
        strWMSNote = G_objService.SB_MyTrim(rsTmp.Fields("WMSNote").Value)
        strBookingNote = G_objService.SB_MyTrim(rsTmp.Fields("BookingNote").Value)
        strCustomsNote = G_objService.SB_MyTrim(rsTmp.Fields("CustomsNote").Value)
        strTrkNote = G_objService.SB_MyTrim(rsTmp.Fields("TrkNote").Value)
        strTepNote = G_objService.SB_MyTrim(rsTmp.Fields("TepNote").Value)
        lHBLPayType = G_objService.SB_MyVal(rsTmp.Fields("HBLPayType").Value)
        lTradeModeType = G_objService.SB_MyVal(rsTmp.Fields("TradeModeType").Value)
        lHMstPayModeType = G_objService.SB_MyVal(rsTmp.Fields("HMstPayModeType").Value)
        lSupplyType = G_objService.SB_MyVal(rsTmp.Fields("SupplyType").Value)
        strContactorNo = G_objService.SB_MyTrim(rsTmp.Fields("ContactorNo").Value)
        strContactor1No = G_objService.SB_MyTrim(rsTmp.Fields("Contactor1No").Value)
        strContactor1 = G_objService.SB_MyTrim(rsTmp.Fields("Contactor1").Value)
        strTel1 = G_objService.SB_MyTrim(rsTmp.Fields("Tel1").Value)
        strFax1 = G_objService.SB_MyTrim(rsTmp.Fields("Fax1").Value)
        strMail1 = G_objService.SB_MyTrim(rsTmp.Fields("Mail1").Value)
        strContactor2No = G_objService.SB_MyTrim(rsTmp.Fields("Contactor2No").Value)
        strContactor2 = G_objService.SB_MyTrim(rsTmp.Fields("Contactor2").Value)
        strTel2 = G_objService.SB_MyTrim(rsTmp.Fields("Tel2").Value)
        strFax2 = G_objService.SB_MyTrim(rsTmp.Fields("Fax2").Value)
        strMail2 = G_objService.SB_MyTrim(rsTmp.Fields("Mail2").Value)
        strContactor3No = G_objService.SB_MyTrim(rsTmp.Fields("Contactor3No").Value)
        strContactor3 = G_objService.SB_MyTrim(rsTmp.Fields("Contactor3").Value)
        strTel3 = G_objService.SB_MyTrim(rsTmp.Fields("Tel3").Value)
        strFax3 = G_objService.SB_MyTrim(rsTmp.Fields("Fax3").Value)
        strMail3 = G_objService.SB_MyTrim(rsTmp.Fields("Mail3").Value)
        dtDeliveryDate = G_objService.DB_MyDate(rsTmp.Fields("DeliveryDate").Value)
        cSmallNum = G_objService.SB_MyVal(rsTmp.Fields("SmallNum").Value)
        lOverType = G_objService.SB_MyVal(rsTmp.Fields("OverType").Value)
        strOPNote = G_objService.SB_MyTrim(rsTmp.Fields("OPNote").Value)
        strPerSize = G_objService.SB_MyTrim(rsTmp.Fields("PerSize").Value)
        strPackageNo = G_objService.SB_MyTrim(rsTmp.Fields("PackageNo").Value)
        lArrCargoType = G_objService.SB_MyVal(rsTmp.Fields("ArrCargoType").Value)
        strActShipperNo = G_objService.SB_MyTrim(rsTmp.Fields("ActShipperNo").Value)
        strAgentNO = G_objService.SB_MyTrim(rsTmp.Fields("AgentNO").Value)
        strMiddlePortNo = G_objService.SB_MyTrim(rsTmp.Fields("MiddlePortNo").Value)
        lInsurance = G_objService.SB_MyVal(rsTmp.Fields("Insurance").Value)
        lLineFlag = G_objService.SB_MyVal(rsTmp.Fields("LineFlag").Value)
        lCustomType = G_objService.SB_MyVal(rsTmp.Fields("CustomType").Value)
        lRadomFile = G_objService.SB_MyVal(rsTmp.Fields("RadomFile").Value)
        strOPSessionNo = G_objService.SB_MyTrim(rsTmp.Fields("OPSessionNo").Value)
        strHOPNo = G_objService.SB_MyTrim(rsTmp.Fields("HOPNo").Value)
        strOPDep1No = G_objService.SB_MyTrim(rsTmp.Fields("OPDep1No").Value)
        lSuperFlag = G_objService.SB_MyVal(rsTmp.Fields("SuperFlag").Value)
        lchkObjTypeIdx = G_objService.SB_MyVal(rsTmp.Fields("chkObjTypeIdx").Value)
        lRadomFileFlag = G_objService.SB_MyVal(rsTmp.Fields("RadomFileFlag").Value)
        lisCon = G_objService.SB_MyVal(rsTmp.Fields("isCon").Value)
        lisTruck = G_objService.SB_MyVal(rsTmp.Fields("isTruck").Value)
        lisDanger = G_objService.SB_MyVal(rsTmp.Fields("isDanger").Value)
        lisCustom = G_objService.SB_MyVal(rsTmp.Fields("isCustom").Value)
        lisAbroadTruck = G_objService.SB_MyVal(rsTmp.Fields("isAbroadTruck").Value)
        lisStock = G_objService.SB_MyVal(rsTmp.Fields("isStock").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomerCode").Value)
        lFCLFlag = G_objService.SB_MyVal(rsTmp.Fields("FCLFlag").Value)
        lOMSTransModeType = G_objService.SB_MyVal(rsTmp.Fields("OMSTransModeType").Value)
        strShiprevotionNo = G_objService.SB_MyTrim(rsTmp.Fields("ShiprevotionNo").Value)
        strSmallPackageNo = G_objService.SB_MyTrim(rsTmp.Fields("SmallPackageNo").Value)
        strShipperAddress = G_objService.SB_MyTrim(rsTmp.Fields("ShipperAddress").Value)
        strConsigneeAddress = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeAddress").Value)
        strNotifierAddress = G_objService.SB_MyTrim(rsTmp.Fields("NotifierAddress").Value)
        strActShipperAddress = G_objService.SB_MyTrim(rsTmp.Fields("ActShipperAddress").Value)
        strActConsigneeAddress = G_objService.SB_MyTrim(rsTmp.Fields("ActConsigneeAddress").Value)
        strActNotifierAddress = G_objService.SB_MyTrim(rsTmp.Fields("ActNotifierAddress").Value)
        strActNotifierNo = G_objService.SB_MyTrim(rsTmp.Fields("ActNotifierNo").Value)
        strDepPortNo = G_objService.SB_MyTrim(rsTmp.Fields("DepPortNo").Value)
        strFinPortName = G_objService.SB_MyTrim(rsTmp.Fields("FinPortName").Value)
        lTransType = G_objService.SB_MyVal(rsTmp.Fields("TransType").Value)
        dtToStandingDate = G_objService.DB_MyDate(rsTmp.Fields("ToStandingDate").Value)
        strBroken = G_objService.SB_MyTrim(rsTmp.Fields("Broken").Value)
        cReachQuantity = G_objService.SB_MyVal(rsTmp.Fields("ReachQuantity").Value)
        strPlatformIm = G_objService.SB_MyTrim(rsTmp.Fields("PlatformIm").Value)
        dtSignForDate = G_objService.DB_MyDate(rsTmp.Fields("SignForDate").Value)
        strDistributionNo = G_objService.SB_MyTrim(rsTmp.Fields("DistributionNo").Value)
        cDistributionQty = G_objService.SB_MyVal(rsTmp.Fields("DistributionQty").Value)
        cOrderResidue = G_objService.SB_MyVal(rsTmp.Fields("OrderResidue").Value)
        strFreightRecord = G_objService.SB_MyTrim(rsTmp.Fields("FreightRecord").Value)
        strFreightRecordNo = G_objService.SB_MyTrim(rsTmp.Fields("FreightRecordNo").Value)
        dtFreightRecordDate = G_objService.DB_MyDate(rsTmp.Fields("FreightRecordDate").Value)
        strLianSuNo = G_objService.SB_MyTrim(rsTmp.Fields("LianSuNo").Value)
        strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)
        strNote2 = G_objService.SB_MyTrim(rsTmp.Fields("Note2").Value)
        dtOverDate = G_objService.DB_MyDate(rsTmp.Fields("OverDate").Value)
        strZTContractNo = G_objService.SB_MyTrim(rsTmp.Fields("ZTContractNo").Value)
        strModel = G_objService.SB_MyTrim(rsTmp.Fields("Model").Value)
        cSignedQuantity = G_objService.SB_MyVal(rsTmp.Fields("SignedQuantity").Value)
        dtShipperDate = G_objService.DB_MyDate(rsTmp.Fields("ShipperDate").Value)
        strWagonNo = G_objService.SB_MyTrim(rsTmp.Fields("WagonNo").Value)
        cShipperQuantity = G_objService.SB_MyVal(rsTmp.Fields("ShipperQuantity").Value)
        strToStanding = G_objService.SB_MyTrim(rsTmp.Fields("ToStanding").Value)
        strWagonTracking = G_objService.SB_MyTrim(rsTmp.Fields("WagonTracking").Value)
        strShipperContractCode = G_objService.SB_MyTrim(rsTmp.Fields("ShipperContractCode").Value)
        strConsigneeContractCode = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeContractCode").Value)
        cRcvQtyCount = G_objService.SB_MyVal(rsTmp.Fields("RcvQtyCount").Value)
        ' This is the last read. Reaching the next line means every column above existed and
        ' converted, so the True result set earlier stands.
        lMKHBLType = G_objService.SB_MyVal(rsTmp.Fields("MKHBLType").Value)
        ' Success path. The recordset is read once and none of the fields change the object
        ' status.
        Exit Function

' LoadFromDB follows a False result by clearing everything, but Delete does not. After a read that
' fails part-way inside Delete, the object can therefore mix values from two different rows.
ErrLine:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds the UPDATE for the current key from every field. All mapped columns are written, not
    ''' only those whose setters ran.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        Dim strSQL As String

        ' The statement is built as one string, and nothing here sends it to the database. It can
        ' be called just to inspect the SQL, though it still needs G_objService for
        ' SB_FormatSQLString.
        strSQL = "Update OMSLSOrder Set "
        ' Numbers are joined with &, which formats them using the current culture. The SQL
        ' therefore needs '.' as the decimal separator: a weight of 12.5 must come out as 12.5 and
        ' not as 12,5.
        strSQL = strSQL & "QuantityCount =" & lQuantityCount & ","
        ' Decimal fields print with their stored scale. A weight stored as 12.50 appears as 12.50,
        ' and one stored as 0 appears as 0.
        strSQL = strSQL & "WeightCount =" & cWeightCount & ","
        strSQL = strSQL & "VolumnCount =" & cVolumnCount & ","
        ' Text values pass through SB_FormatSQLString and are then wrapped in single quotes.
        strSQL = strSQL & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        ' Every text value is wrapped in quotes, so the UPDATE never writes the NULL keyword into
        ' a text column, and an empty field goes out as ''.
        strSQL = strSQL & "LSOrderCode ='" & G_objService.SB_FormatSQLString(strLSOrderCode) & "',"
        strSQL = strSQL & "POSONo ='" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Dates are sent as quoted text in yyyy-MM-dd HH:mm:ss form with a 24-hour clock. A
        ' cleared date goes out as '1900-01-01 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        ' In this pattern MM is the month and mm the minutes. Swapping them would write a
        ' timestamp that looks valid but is wrong.
        strSQL = strSQL & "LatestDate ='" & Format$(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Contactor ='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel ='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax ='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Mail ='" & G_objService.SB_FormatSQLString(strMail) & "',"
        ' Integer fields print without separators or quotes, and a negative code keeps its minus
        ' sign right after the equals sign.
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
        strSQL = strSQL & "ImExType =" & lImExType & ","
        strSQL = strSQL & "CargoType =" & lCargoType & ","
        strSQL = strSQL & "AsignType =" & lAsignType & ","
        strSQL = strSQL & "LodportNo ='" & G_objService.SB_FormatSQLString(strLodportNo) & "',"
        strSQL = strSQL & "DevportNo ='" & G_objService.SB_FormatSQLString(strDevportNo) & "',"
        ' ETDDate and ETADate go out with their full time of day, and nothing rounds them to the
        ' date.
        strSQL = strSQL & "ETDDate ='" & Format$(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ETADate ='" & Format$(dtETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "QtyCount =" & cQtyCount & ","
        strSQL = strSQL & "WtCount =" & cWtCount & ","
        strSQL = strSQL & "VolCount =" & cVolCount & ","
        strSQL = strSQL & "LSOPNo ='" & G_objService.SB_FormatSQLString(strLSOPNo) & "',"
        strSQL = strSQL & "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OPDepNo ='" & G_objService.SB_FormatSQLString(strOPDepNo) & "',"
        strSQL = strSQL & "ShipperNo ='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "Shipper ='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "Consignee ='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier ='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "WMSNote ='" & G_objService.SB_FormatSQLString(strWMSNote) & "',"
        strSQL = strSQL & "BookingNote ='" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        strSQL = strSQL & "CustomsNote ='" & G_objService.SB_FormatSQLString(strCustomsNote) & "',"
        strSQL = strSQL & "TrkNote ='" & G_objService.SB_FormatSQLString(strTrkNote) & "',"
        strSQL = strSQL & "TepNote ='" & G_objService.SB_FormatSQLString(strTepNote) & "',"
        strSQL = strSQL & "HBLPayType =" & lHBLPayType & ","
        strSQL = strSQL & "TradeModeType =" & lTradeModeType & ","
        strSQL = strSQL & "HMstPayModeType =" & lHMstPayModeType & ","
        strSQL = strSQL & "SupplyType =" & lSupplyType & ","
        strSQL = strSQL & "ContactorNo ='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "Contactor1No ='" & G_objService.SB_FormatSQLString(strContactor1No) & "',"
        strSQL = strSQL & "Contactor1 ='" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSQL = strSQL & "Tel1 ='" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL = strSQL & "Fax1 ='" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL = strSQL & "Mail1 ='" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSQL = strSQL & "Contactor2No ='" & G_objService.SB_FormatSQLString(strContactor2No) & "',"
        strSQL = strSQL & "Contactor2 ='" & G_objService.SB_FormatSQLString(strContactor2) & "',"
        strSQL = strSQL & "Tel2 ='" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSQL = strSQL & "Fax2 ='" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSQL = strSQL & "Mail2 ='" & G_objService.SB_FormatSQLString(strMail2) & "',"
        strSQL = strSQL & "Contactor3No ='" & G_objService.SB_FormatSQLString(strContactor3No) & "',"
        strSQL = strSQL & "Contactor3 ='" & G_objService.SB_FormatSQLString(strContactor3) & "',"
        strSQL = strSQL & "Tel3 ='" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSQL = strSQL & "Fax3 ='" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSQL = strSQL & "Mail3 ='" & G_objService.SB_FormatSQLString(strMail3) & "',"
        strSQL = strSQL & "DeliveryDate ='" & Format$(dtDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SmallNum =" & cSmallNum & ","
        strSQL = strSQL & "OverType =" & lOverType & ","
        strSQL = strSQL & "OPNote ='" & G_objService.SB_FormatSQLString(strOPNote) & "',"
        strSQL = strSQL & "PerSize ='" & G_objService.SB_FormatSQLString(strPerSize) & "',"
        strSQL = strSQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "ArrCargoType =" & lArrCargoType & ","
        strSQL = strSQL & "ActShipperNo ='" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"
        strSQL = strSQL & "AgentNO ='" & G_objService.SB_FormatSQLString(strAgentNO) & "',"
        strSQL = strSQL & "MiddlePortNo ='" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL = strSQL & "Insurance =" & lInsurance & ","
        strSQL = strSQL & "LineFlag =" & lLineFlag & ","
        strSQL = strSQL & "CustomType =" & lCustomType & ","
        strSQL = strSQL & "RadomFile =" & lRadomFile & ","
        strSQL = strSQL & "OPSessionNo ='" & G_objService.SB_FormatSQLString(strOPSessionNo) & "',"
        strSQL = strSQL & "HOPNo ='" & G_objService.SB_FormatSQLString(strHOPNo) & "',"
        strSQL = strSQL & "OPDep1No ='" & G_objService.SB_FormatSQLString(strOPDep1No) & "',"
        strSQL = strSQL & "SuperFlag =" & lSuperFlag & ","
        strSQL = strSQL & "chkObjTypeIdx =" & lchkObjTypeIdx & ","
        strSQL = strSQL & "RadomFileFlag =" & lRadomFileFlag & ","
        strSQL = strSQL & "isCon =" & lisCon & ","
        strSQL = strSQL & "isTruck =" & lisTruck & ","
        strSQL = strSQL & "isDanger =" & lisDanger & ","
        strSQL = strSQL & "isCustom =" & lisCustom & ","
        strSQL = strSQL & "isAbroadTruck =" & lisAbroadTruck & ","
        strSQL = strSQL & "isStock =" & lisStock & ","
        strSQL = strSQL & "CustomerCode ='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "FCLFlag =" & lFCLFlag & ","
        strSQL = strSQL & "OMSTransModeType =" & lOMSTransModeType & ","
        strSQL = strSQL & "ShiprevotionNo ='" & G_objService.SB_FormatSQLString(strShiprevotionNo) & "',"
        strSQL = strSQL & "SmallPackageNo ='" & G_objService.SB_FormatSQLString(strSmallPackageNo) & "',"
        strSQL = strSQL & "ShipperAddress ='" & G_objService.SB_FormatSQLString(strShipperAddress) & "',"
        strSQL = strSQL & "ConsigneeAddress ='" & G_objService.SB_FormatSQLString(strConsigneeAddress) & "',"
        strSQL = strSQL & "NotifierAddress ='" & G_objService.SB_FormatSQLString(strNotifierAddress) & "',"
        strSQL = strSQL & "ActShipperAddress ='" & G_objService.SB_FormatSQLString(strActShipperAddress) & "',"
        strSQL = strSQL & "ActConsigneeAddress ='" & G_objService.SB_FormatSQLString(strActConsigneeAddress) & "',"
        strSQL = strSQL & "ActNotifierAddress ='" & G_objService.SB_FormatSQLString(strActNotifierAddress) & "',"
        strSQL = strSQL & "ActNotifierNo ='" & G_objService.SB_FormatSQLString(strActNotifierNo) & "',"
        strSQL = strSQL & "DepPortNo ='" & G_objService.SB_FormatSQLString(strDepPortNo) & "',"
        strSQL = strSQL & "FinPortName ='" & G_objService.SB_FormatSQLString(strFinPortName) & "',"
        strSQL = strSQL & "TransType =" & lTransType & ","
        strSQL = strSQL & "ToStandingDate ='" & Format$(dtToStandingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "Broken ='" & G_objService.SB_FormatSQLString(strBroken) & "',"
        ' ReachQuantity and the other Decimal quantities use the same unquoted form as
        ' WeightCount.
        strSQL = strSQL & "ReachQuantity =" & cReachQuantity & ","
        strSQL = strSQL & "PlatformIm ='" & G_objService.SB_FormatSQLString(strPlatformIm) & "',"
        strSQL = strSQL & "SignForDate ='" & Format$(dtSignForDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "DistributionNo ='" & G_objService.SB_FormatSQLString(strDistributionNo) & "',"
        strSQL = strSQL & "DistributionQty =" & cDistributionQty & ","
        strSQL = strSQL & "OrderResidue =" & cOrderResidue & ","
        strSQL = strSQL & "FreightRecord ='" & G_objService.SB_FormatSQLString(strFreightRecord) & "',"
        strSQL = strSQL & "FreightRecordNo ='" & G_objService.SB_FormatSQLString(strFreightRecordNo) & "',"
        strSQL = strSQL & "FreightRecordDate ='" & Format$(dtFreightRecordDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LianSuNo ='" & G_objService.SB_FormatSQLString(strLianSuNo) & "',"
        strSQL = strSQL & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "Note2 ='" & G_objService.SB_FormatSQLString(strNote2) & "',"
        strSQL = strSQL & "OverDate ='" & Format$(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ZTContractNo ='" & G_objService.SB_FormatSQLString(strZTContractNo) & "',"
        strSQL = strSQL & "Model ='" & G_objService.SB_FormatSQLString(strModel) & "',"
        strSQL = strSQL & "SignedQuantity =" & cSignedQuantity & ","
        strSQL = strSQL & "ShipperDate ='" & Format$(dtShipperDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WagonNo ='" & G_objService.SB_FormatSQLString(strWagonNo) & "',"
        strSQL = strSQL & "ShipperQuantity =" & cShipperQuantity & ","
        strSQL = strSQL & "ToStanding ='" & G_objService.SB_FormatSQLString(strToStanding) & "',"
        strSQL = strSQL & "WagonTracking ='" & G_objService.SB_FormatSQLString(strWagonTracking) & "',"
        strSQL = strSQL & "ShipperContractCode ='" & G_objService.SB_FormatSQLString(strShipperContractCode) & "',"
        strSQL = strSQL & "ConsigneeContractCode ='" & G_objService.SB_FormatSQLString(strConsigneeContractCode) & "',"
        strSQL = strSQL & "RcvQtyCount =" & cRcvQtyCount & ","
        ' Last SET item, so it has no trailing comma. A column added after it must carry the comma
        ' over.
        strSQL = strSQL & "MKHBLType =" & lMKHBLType & ""
        ' The key selects the row. This relies on lOMSLSOrderID holding the key from LoadFromDB or
        ' from the insert.
        strSQL = strSQL & " Where OMSLSOrderID =" & lOMSLSOrderID

        ' Example: a loaded order 42 with no field changed still yields a statement that names
        ' every mapped column and ends in Where OMSLSOrderID =42. On a NewItem object the key is
        ' -1, so the statement targets key -1.
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds the INSERT from every field. OMSLSOrderID is left out, and SaveToDB takes the new key
    ''' from DB_GetInsertID instead.
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strSQL As String

        ' The column list and the VALUES list below must keep the same count and order. Adding,
        ' removing or moving a column means editing both at the same position.
        strSQL = "Insert Into OMSLSOrder ("
        ' Column names are written bare and comma-separated, with the same spelling as in the
        ' UPDATE's SET list, so both builders depend on those exact names.
        strSQL = strSQL & "QuantityCount,"
        strSQL = strSQL & "WeightCount,"
        strSQL = strSQL & "VolumnCount,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "LSOrderCode,"
        strSQL = strSQL & "POSONo,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "Mail,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "CargoType,"
        strSQL = strSQL & "AsignType,"
        strSQL = strSQL & "LodportNo,"
        strSQL = strSQL & "DevportNo,"
        strSQL = strSQL & "ETDDate,"
        strSQL = strSQL & "ETADate,"
        strSQL = strSQL & "QtyCount,"
        strSQL = strSQL & "WtCount,"
        strSQL = strSQL & "VolCount,"
        strSQL = strSQL & "LSOPNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OPDepNo,"
        strSQL = strSQL & "ShipperNo,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "WMSNote,"
        strSQL = strSQL & "BookingNote,"
        strSQL = strSQL & "CustomsNote,"
        strSQL = strSQL & "TrkNote,"
        strSQL = strSQL & "TepNote,"
        strSQL = strSQL & "HBLPayType,"
        strSQL = strSQL & "TradeModeType,"
        strSQL = strSQL & "HMstPayModeType,"
        strSQL = strSQL & "SupplyType,"
        strSQL = strSQL & "ContactorNo,"
        strSQL = strSQL & "Contactor1No,"
        strSQL = strSQL & "Contactor1,"
        strSQL = strSQL & "Tel1,"
        strSQL = strSQL & "Fax1,"
        strSQL = strSQL & "Mail1,"
        strSQL = strSQL & "Contactor2No,"
        strSQL = strSQL & "Contactor2,"
        strSQL = strSQL & "Tel2,"
        strSQL = strSQL & "Fax2,"
        strSQL = strSQL & "Mail2,"
        strSQL = strSQL & "Contactor3No,"
        strSQL = strSQL & "Contactor3,"
        strSQL = strSQL & "Tel3,"
        strSQL = strSQL & "Fax3,"
        strSQL = strSQL & "Mail3,"
        strSQL = strSQL & "DeliveryDate,"
        strSQL = strSQL & "SmallNum,"
        strSQL = strSQL & "OverType,"
        strSQL = strSQL & "OPNote,"
        strSQL = strSQL & "PerSize,"
        strSQL = strSQL & "PackageNo,"
        strSQL = strSQL & "ArrCargoType,"
        strSQL = strSQL & "ActShipperNo,"
        strSQL = strSQL & "AgentNO,"
        strSQL = strSQL & "MiddlePortNo,"
        strSQL = strSQL & "Insurance,"
        strSQL = strSQL & "LineFlag,"
        strSQL = strSQL & "CustomType,"
        strSQL = strSQL & "RadomFile,"
        strSQL = strSQL & "OPSessionNo,"
        strSQL = strSQL & "HOPNo,"
        strSQL = strSQL & "OPDep1No,"
        strSQL = strSQL & "SuperFlag,"
        strSQL = strSQL & "chkObjTypeIdx,"
        strSQL = strSQL & "RadomFileFlag,"
        strSQL = strSQL & "isCon,"
        strSQL = strSQL & "isTruck,"
        strSQL = strSQL & "isDanger,"
        strSQL = strSQL & "isCustom,"
        strSQL = strSQL & "isAbroadTruck,"
        strSQL = strSQL & "isStock,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "FCLFlag,"
        strSQL = strSQL & "OMSTransModeType,"
        strSQL = strSQL & "ShiprevotionNo,"
        strSQL = strSQL & "SmallPackageNo,"
        strSQL = strSQL & "ShipperAddress,"
        strSQL = strSQL & "ConsigneeAddress,"
        strSQL = strSQL & "NotifierAddress,"
        strSQL = strSQL & "ActShipperAddress,"
        strSQL = strSQL & "ActConsigneeAddress,"
        strSQL = strSQL & "ActNotifierAddress,"
        strSQL = strSQL & "ActNotifierNo,"
        strSQL = strSQL & "DepPortNo,"
        strSQL = strSQL & "FinPortName,"
        strSQL = strSQL & "TransType,"
        strSQL = strSQL & "ToStandingDate,"
        strSQL = strSQL & "Broken,"
        strSQL = strSQL & "ReachQuantity,"
        strSQL = strSQL & "PlatformIm,"
        strSQL = strSQL & "SignForDate,"
        strSQL = strSQL & "DistributionNo,"
        strSQL = strSQL & "DistributionQty,"
        strSQL = strSQL & "OrderResidue,"
        strSQL = strSQL & "FreightRecord,"
        strSQL = strSQL & "FreightRecordNo,"
        strSQL = strSQL & "FreightRecordDate,"
        strSQL = strSQL & "LianSuNo,"
        strSQL = strSQL & "Note,"
        strSQL = strSQL & "Note2,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "ZTContractNo,"
        strSQL = strSQL & "Model,"
        strSQL = strSQL & "SignedQuantity,"
        strSQL = strSQL & "ShipperDate,"
        strSQL = strSQL & "WagonNo,"
        strSQL = strSQL & "ShipperQuantity,"
        strSQL = strSQL & "ToStanding,"
        strSQL = strSQL & "WagonTracking,"
        strSQL = strSQL & "ShipperContractCode,"
        strSQL = strSQL & "ConsigneeContractCode,"
        strSQL = strSQL & "RcvQtyCount,"
        ' Last column, so it has no trailing comma, matching the last value below.
        strSQL = strSQL & "MKHBLType"
        ' The VALUES list starts here, and its entries follow the column list one for one, so the
        ' Nth value lands in the Nth column.
        strSQL = strSQL & ") Values("
        ' Numeric values are unquoted and formatted by the current culture, as in GetUpdateSQL.
        strSQL = strSQL & "" & lQuantityCount & ","
        strSQL = strSQL & "" & cWeightCount & ","
        strSQL = strSQL & "" & cVolumnCount & ","
        ' Text values are quoted and passed through SB_FormatSQLString exactly as in GetUpdateSQL,
        ' so an empty field goes in as an empty quoted string.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLSOrderCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' The timestamp pattern is the same as in GetUpdateSQL, so inserted and updated dates have
        ' identical text form.
        strSQL = strSQL & "'" & Format$(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & Format$(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMail) & "',"
        strSQL = strSQL & "" & lAirSeaType & ","
        strSQL = strSQL & "" & lImExType & ","
        strSQL = strSQL & "" & lCargoType & ","
        strSQL = strSQL & "" & lAsignType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLodportNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDevportNo) & "',"
        strSQL = strSQL & "'" & Format$(dtETDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format$(dtETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & cQtyCount & ","
        strSQL = strSQL & "" & cWtCount & ","
        strSQL = strSQL & "" & cVolCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLSOPNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBookingNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomsNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrkNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTepNote) & "',"
        strSQL = strSQL & "" & lHBLPayType & ","
        strSQL = strSQL & "" & lTradeModeType & ","
        strSQL = strSQL & "" & lHMstPayModeType & ","
        strSQL = strSQL & "" & lSupplyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMail1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMail2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMail3) & "',"
        strSQL = strSQL & "'" & Format$(dtDeliveryDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "" & cSmallNum & ","
        strSQL = strSQL & "" & lOverType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPerSize) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
        strSQL = strSQL & "" & lArrCargoType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNO) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMiddlePortNo) & "',"
        strSQL = strSQL & "" & lInsurance & ","
        strSQL = strSQL & "" & lLineFlag & ","
        strSQL = strSQL & "" & lCustomType & ","
        strSQL = strSQL & "" & lRadomFile & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPSessionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHOPNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPDep1No) & "',"
        strSQL = strSQL & "" & lSuperFlag & ","
        strSQL = strSQL & "" & lchkObjTypeIdx & ","
        strSQL = strSQL & "" & lRadomFileFlag & ","
        strSQL = strSQL & "" & lisCon & ","
        strSQL = strSQL & "" & lisTruck & ","
        strSQL = strSQL & "" & lisDanger & ","
        strSQL = strSQL & "" & lisCustom & ","
        strSQL = strSQL & "" & lisAbroadTruck & ","
        strSQL = strSQL & "" & lisStock & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "" & lFCLFlag & ","
        strSQL = strSQL & "" & lOMSTransModeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShiprevotionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSmallPackageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifierAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActShipperAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActConsigneeAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActNotifierAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strActNotifierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepPortNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinPortName) & "',"
        strSQL = strSQL & "" & lTransType & ","
        strSQL = strSQL & "'" & Format$(dtToStandingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBroken) & "',"
        strSQL = strSQL & "" & cReachQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPlatformIm) & "',"
        strSQL = strSQL & "'" & Format$(dtSignForDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDistributionNo) & "',"
        strSQL = strSQL & "" & cDistributionQty & ","
        strSQL = strSQL & "" & cOrderResidue & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFreightRecord) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFreightRecordNo) & "',"
        strSQL = strSQL & "'" & Format$(dtFreightRecordDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLianSuNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote2) & "',"
        strSQL = strSQL & "'" & Format$(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strZTContractNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strModel) & "',"
        strSQL = strSQL & "" & cSignedQuantity & ","
        strSQL = strSQL & "'" & Format$(dtShipperDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWagonNo) & "',"
        strSQL = strSQL & "" & cShipperQuantity & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToStanding) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWagonTracking) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeContractCode) & "',"
        strSQL = strSQL & "" & cRcvQtyCount & ","
        ' Last value, with no trailing comma, to pair with MKHBLType in the column list.
        strSQL = strSQL & "" & lMKHBLType & ""
        strSQL = strSQL & ")"
        ' Building the string leaves the status, the key and every field as they were.
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to its empty value, marks the object NewItem and drops the key.
    ''' strErrorMsg is not touched, so earlier messages survive a clear.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Fields are assigned directly, not through the properties, so the status is set here and
        ' not derived from ChangeObjStatus.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c
        ' -1 means no row, so a SaveToDB after clearing inserts.
        lOMSLSOrderID = -1
        ' Numbers reset to 0, which the setters then compare against. Assigning 0 to a cleared
        ' object is a no-op, and a NewItem object stays NewItem either way.
        lQuantityCount = 0
        cWeightCount = 0
        cVolumnCount = 0
        ' Strings reset to "", not Nothing. Because of VB string equality, a later assignment of
        ' either "" or Nothing exits its setter early.
        strCargoNameC = ""
        strLSOrderCode = ""
        strPOSONo = ""
        strMakingPersonNo = ""
        ' Dates reset to 1900-01-01 rather than Date's default of 0001-01-01. The SQL builders
        ' send that value for every unset date.
        dtMakingDate = CDate("1900-01-01")
        strCustomerNo = ""
        strLatestPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strContactor = ""
        strTel = ""
        strFax = ""
        strMail = ""
        ' Integer codes and flags also reset to 0, so an inserted row with no codes set explicitly
        ' carries 0 in each of those columns.
        lAirSeaType = 0
        lImExType = 0
        lCargoType = 0
        lAsignType = 0
        strLodportNo = ""
        strDevportNo = ""
        dtETDDate = CDate("1900-01-01")
        dtETADate = CDate("1900-01-01")
        cQtyCount = 0
        cWtCount = 0
        cVolCount = 0
        strLSOPNo = ""
        strSalesNo = ""
        strDepartmentNo = ""
        strOPDepNo = ""
        strShipperNo = ""
        strShipper = ""
        strConsigneeNo = ""
        strConsignee = ""
        strNotifier = ""
        strMark = ""
        strCargoName = ""
        strWMSNote = ""
        strBookingNote = ""
        strCustomsNote = ""
        strTrkNote = ""
        strTepNote = ""
        lHBLPayType = 0
        lTradeModeType = 0
        lHMstPayModeType = 0
        lSupplyType = 0
        strContactorNo = ""
        strContactor1No = ""
        strContactor1 = ""
        strTel1 = ""
        strFax1 = ""
        strMail1 = ""
        strContactor2No = ""
        strContactor2 = ""
        strTel2 = ""
        strFax2 = ""
        strMail2 = ""
        strContactor3No = ""
        strContactor3 = ""
        strTel3 = ""
        strFax3 = ""
        strMail3 = ""
        dtDeliveryDate = CDate("1900-01-01")
        cSmallNum = 0
        lOverType = 0
        strOPNote = ""
        strPerSize = ""
        strPackageNo = ""
        lArrCargoType = 0
        strActShipperNo = ""
        strAgentNO = ""
        strMiddlePortNo = ""
        lInsurance = 0
        lLineFlag = 0
        lCustomType = 0
        lRadomFile = 0
        strOPSessionNo = ""
        strHOPNo = ""
        strOPDep1No = ""
        lSuperFlag = 0
        lchkObjTypeIdx = 0
        lRadomFileFlag = 0
        lisCon = 0
        lisTruck = 0
        lisDanger = 0
        lisCustom = 0
        lisAbroadTruck = 0
        lisStock = 0
        strCustomerCode = ""
        lFCLFlag = 0
        lOMSTransModeType = 0
        strShiprevotionNo = ""
        strSmallPackageNo = ""
        strShipperAddress = ""
        strConsigneeAddress = ""
        strNotifierAddress = ""
        strActShipperAddress = ""
        strActConsigneeAddress = ""
        strActNotifierAddress = ""
        strActNotifierNo = ""
        strDepPortNo = ""
        strFinPortName = ""
        lTransType = 0
        dtToStandingDate = CDate("1900-01-01")
        strBroken = ""
        cReachQuantity = 0
        strPlatformIm = ""
        dtSignForDate = CDate("1900-01-01")
        strDistributionNo = ""
        cDistributionQty = 0
        cOrderResidue = 0
        strFreightRecord = ""
        strFreightRecordNo = ""
        dtFreightRecordDate = CDate("1900-01-01")
        strLianSuNo = ""
        strNote = ""
        strNote2 = ""
        dtOverDate = CDate("1900-01-01")
        strZTContractNo = ""
        strModel = ""
        cSignedQuantity = 0
        dtShipperDate = CDate("1900-01-01")
        strWagonNo = ""
        cShipperQuantity = 0
        strToStanding = ""
        strWagonTracking = ""
        strShipperContractCode = ""
        strConsigneeContractCode = ""
        cRcvQtyCount = 0
        ' This is the last reset. strErrorMsg and G_objService are left alone, so a cleared object
        ' keeps its service and can be loaded or saved again straight away.
        lMKHBLType = 0

    End Sub

    ''' <summary>
    ''' Sets the starting state of a new instance, which is the same as a cleared one.
    ''' </summary>
    Private Sub SetDefaultNew()

        ' ClearData runs with its default argument. Because SetDefaultNew is private, the
        ' constructor is its only caller in this class.
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Dirty-tracking step called by every data setter after a real change. Only a loaded object
    ''' becomes UpdateItem.
    ''' </summary>
    Private Sub ChangeObjStatus()

        ' There is no Case Else, so a status outside these four is also left unchanged, and
        ' SaveToDB then refuses it.
        Select Case lObjStatus
            ' A new object stays new, so its edits are saved by the INSERT.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNewItem_c

            ' First change after a load or save. From here SaveToDB issues an UPDATE.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad_c
                ' Example: after LoadFromDB(42), setting Tel to a new number runs this assignment.
                ' Setting Fax next finds UpdateItem and changes nothing further.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdateItem_c

            ' Already dirty. Further edits add to the same pending UPDATE.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusUpdateItem_c

            ' Edits to an Obsolete object do not change its status, so SaveToDB still refuses it.
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusObsolete_c

        End Select

    End Sub

End Class
