' Holds one record as private backing fields, each exposed through a public property, on top of
' CalvoBex.SysBaseCargo. Construction runs SetDefaultNew, and SetService binds G_objService only
' after the passed service reports a connection. Most data setters follow one path: compare the
' incoming value with the stored one, store it when different, then call ChangeObjStatus. An
' assignment of an equal value therefore leaves the object untouched. HBillID and ObjStatus are
' the exceptions: they store without calling ChangeObjStatus, so a key can be loaded or a status
' set without marking an edit.
Partial Public Class SvcHBill
    Inherits CalvoBex.SysBaseCargo

#Region "Class Variables"
    ''' <summary>
    ''' Backing fields. Before New runs SetDefaultNew they hold the language defaults: 0 for Integer
    ''' and Decimal, Nothing for String and #1/1/0001# for Date. Each tracked property compares an
    ''' incoming value against what is stored here to decide whether the assignment is a change.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Holds the text returned by ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key field. Its property stores values without change tracking.
    ''' </summary>
    Private lHBillID As Integer

    ''' <summary>
    ''' Exposed through OrderBillID, whose setter only stores and calls ChangeObjStatus when the
    ''' incoming Integer differs from this field.
    ''' </summary>
    Private lOrderBillID As Integer

    Private lOrderCargoNameID As Integer

    Private lOrderCustomID As Integer

    Private lOrderProfitID As Integer

    Private lOrderCustomerID As Integer

    Private lOrderQuantityID As Integer

    Private lOrderSubQtyID As Integer

    Private lOrderAirID As Integer

    Private lOrderShipperID As Integer

    Private lOrderPortID As Integer

    Private lTruckBillID As Integer

    Private lOrderDangerID As Integer

    Private lOrderStockID As Integer

    Private lOrderDisVslvoyageID As Integer

    ''' <summary>
    ''' A plain Integer code with no enum behind it, so its property accepts any value from
    ''' Integer.MinValue to Integer.MaxValue.
    ''' </summary>
    Private lHBLType As Integer

    ''' <summary>
    ''' MasterCode, MBLCode and BLCode each have their own field, so writing one code never copies
    ''' into or clears another.
    ''' </summary>
    Private strMasterCode As String

    Private strMBLCode As String

    Private strBLCode As String

    Private strReferenceCode As String

    Private strHBarCode As String

    Private lHBillPayType As Integer

    Private lHTransModeType As Integer

    Private lHMstPayModeType As Integer

    Private lHSubPayModeType As Integer

    ''' <summary>
    ''' Compared in its property with Date inequality, so a change in the time of day alone counts
    ''' as a different value.
    ''' </summary>
    Private dtMakingDate As Date

    Private strMakingPersonNo As String

    Private dtLatestDate As Date

    Private strLatestPersonNo As String

    Private lStatusHBillType As Integer

    Private strHBLNote As String

    Private strHBillNote As String

    Private strClassNo As String

    Private lHBLCloseFlag As Integer

    Private dtHBLCloseDate As Date

    Private strHBLClosePersonNo As String

    Private lHBLOverFlag As Integer

    Private dtHBLOverDate As Date

    Private strHBLOverPersonNo As String

    ''' <summary>
    ''' Stored as given through its property; nothing in this class recomputes it from any of the
    ''' Order ID fields.
    ''' </summary>
    Private lOrderBillIDsBitCount As Integer

    Private lCommitFlag As Integer

    Private dtCommitDate As Date

    Private strCommitPersonNo As String

    Private lGrantFlag As Integer

    Private dtGrantDate As Date

    Private strGrantPersonNo As String

    Private lOrderVslvoyageID As Integer

    Private lHBLInnerType As Integer

    Private strBLManageNote As String

    Private strBLSalesNo As String

    Private strHBLDestination As String

    Private lOrderHBLOpID As Integer

    Private strHBLDestNo As String

    ''' <summary>
    ''' The original and copy counts are separate Integers; neither is derived from or bounded by
    ''' the other.
    ''' </summary>
    Private lHBLOriCount As Integer

    Private lHBLCopyCount As Integer

    Private strHMstPayModeName As String

    Private strHBLDistributeNo As String

    Private lHBLDeliveryType As Integer

    Private dtIssueDate As Date

    Private strIssuePlaceNo As String

    Private strIssuePlaceName As String

    Private strPayAtPlace As String

    Private strOnBrdVslvoy As String

    Private strOnBrdLoading As String

    Private dtOnBrdDate As Date

    Private lLEACount As Integer

    Private lSEACount As Integer

    ''' <summary>
    ''' Declared Decimal, so its property compares with Decimal equality rather than Integer
    ''' equality.
    ''' </summary>
    Private cCertifyFlag As Decimal

    Private lHOPType As Integer

    Private lHOPResult As Integer

    Private strHDepNo As String

    Private strHCommitDepNo As String

    Private strHBLConChar As String

    Private dtTrcIssueDODate As Date

    Private dtTrcChangeDODate As Date

    Private dtTrcReleaseDate As Date

    Private strTrcHBadNote As String

    Private lTrcHEDIFlag As Integer

    Private lWebHBLFlag As Integer

    Private dtWebHBLDate As Date

    Private strWebHBLPersonNo As String

    Private dtTrcCustomDate As Date

    Private lHOut1ID As Integer

    Private lHOut2ID As Integer

    Private lHOut3ID As Integer

    Private lOrderCusQtyID As Integer

    ''' <summary>
    ''' An Integer, so it ranges from -2,147,483,648 to 2,147,483,647, and arithmetic that passes
    ''' the top throws OverflowException under VB's default overflow checking.
    ''' </summary>
    Private lEditTimeStamp As Integer

    Private lOrderSeaID As Integer

    Private strUserDefined1 As String

    Private strUserDefined2 As String

    Private strUserDefined3 As String

    Private strUserDefined4 As String

    ''' <summary>
    ''' Decimal rather than Integer, so unlike the string user-defined fields above it can hold a
    ''' value such as 12.75 exactly.
    ''' </summary>
    Private cUserDefined5 As Decimal

    Private cUserDefined6 As Decimal

    ''' <summary>
    ''' The Date user-defined slots default to #1/1/0001#, which a caller can't tell apart from a
    ''' date deliberately set to that value.
    ''' </summary>
    Private dtUserDefined7 As Date

    Private dtUserDefined8 As Date

    Private strSignPersonNo As String

    Private dtSignDate As Date

    Private strDepartmentNo As String

    Private strSectionNo As String

    Private strOpNo As String

    Private lImExType As Integer

    Private lAirSeaType As Integer

    Private lSupplyType As Integer

    Private lCashFlag As Integer

    Private dtCashDate As Date

    Private lMBLCloseFlag As Integer

    Private dtMBLCloseDate As Date

    Private strMBLClosePerNo As String

    Private lLockFeeFlag As Integer

    Private dtLockFeeDate As Date

    Private strLockFeePersonNo As String

    Private lOverFlag As Integer

    Private dtOverDate As Date

    Private strOverPerNo As String

    Private lIOType As Integer

    Private dtIODate As Date

    Private strIOPerNo As String

    Private lChFlag As Integer

    Private dtChDate As Date

    Private strChPerNo As String

    Private lFinFlag As Integer

    Private dtFinDate As Date

    Private strFinPerNo As String

    Private strBLOPNo As String

    Private dtOrderDate As Date

    Private strSDepNo As String

    Private dtPlanDate As Date

    Private dtMBLSaveDate As Date

    Private dtMBLAddDate As Date

    Private lOMSLSOrderID As Integer

    Private strPOSONO As String

    Private dtETDDate As Date

    Private dtETADate As Date

    Private strWMSNote As String

    Private strBookingNote As String

    Private strCustomsNote As String

    Private strTrkNote As String

    Private strTepNote As String

    Private lHBLPayType As Integer

    Private lTradeModeType As Integer

    Private lCargoType As Integer

    Private dtFlightDate As Date

    Private lTransType As Integer

    Private lHBLObjIdx As Integer

    Private strHBLSalesNo As String

    Private dtEDISendDate As Date

    Private strCusPerNo As String

    Private strHOPNo As String

    Private strOPDepNo As String

    Private strWearHouseNo As String

    Private dtETD As Date

    Private dtETA As Date

    Private strOPDep1No As String

    Private lOrderFlag As Integer

    Private strOrderPerNo As String

    Private lDeleteFlag As Integer

    Private dtDeleteDate As Date

    Private strDeletePersonNo As String

    Private strCustomRelPerNo As String

    Private dtCustomRelDate As Date

    Private strOPSessionNo As String

    Private lSuperFlag As Integer

    Private dtDeliveryDate As Date

    Private lRadomFile As Integer

    ''' <summary>
    ''' The three pre-quantities are Decimal, so a weight such as 10.25 is kept exactly instead of
    ''' being rounded as an Integer would be.
    ''' </summary>
    Private cPreQty As Decimal

    Private cPreWT As Decimal

    Private cPreVol As Decimal

    Private lPreFlag As Integer

    Private strShipNote As String

    Private strSPNote As String

    Private strHBLFeeNote As String

    Private lRemQty As Integer

    Private lCustomRelFlag As Integer

    Private lPlanFlag As Integer

    Private strPlanPerNo As String

    Private lLineFlag As Integer

    Private lArrCargoType As Integer

    Private lInsurance As Integer

    ''' <summary>
    ''' Decimal, so both fractional values and their scale, such as 0.50 against 0.5, are kept as
    ''' assigned.
    ''' </summary>
    Private cSmallNum As Decimal

    Private lOverType As Integer

    Private cPreFeeWeightCount As Decimal

    Private lRadomFileFlag As Integer

    Private lisCon As Integer

    Private lisTruck As Integer

    Private lisDanger As Integer

    Private lisCustom As Integer

    Private lisAbroadTruck As Integer

    Private lisStock As Integer

    Private lCODFlag As Integer

    Private dtCODDate As Date

    Private strVessleName As String

    Private strShiprevotionNo As String

    Private strSmallPackageNo As String

    Private lHReceiptFlag As Integer

    Private dtHReceiptDate As Date

    Private strHReceiptNo As String

    Private lFinancialOKflag As Integer

    Private dtFinancialOKDate As Date

    Private strFinancialOKPerSonNo As String

    Private lImExTypes As Integer

    Private lAirSeaTypes As Integer

    Private lFCLFlag As Integer

    Private lMode As Integer

    Private strVoyage As String

    Private strCarrierName As String

    Private strCarrierNo As String

    ''' <summary>
    ''' Decimal rather than Integer, so a count such as 2.5 is held without rounding.
    ''' </summary>
    Private cWMCount As Decimal

    Private dtATADate As Date

    Private dtChangeDocDate As Date

    Private dtReservationDate As Date

    Private dtArrivalNoticeDate As Date

    Private dtBookingDate As Date

    Private strShipperName As String

    Private strShipperNo As String

    Private strCustomerName As String

    Private strCustomerNo As String

    Private strDSVPIC As String

    Private strAgentName As String

    Private strAgentNo As String

    Private strReservationPersonName As String

    Private strEMail As String

    Private lReservationFlag As Integer

    Private lChangeDocFlag As Integer

    Private strChangeDocPersonNo As String

    Private lAppKPFlag As Integer

    Private dtAppKPDate As Date

    Private strAppKPName As String

    Private lKPFlag As Integer

    Private dtKPDate As Date

    Private strKPPersonNo As String

    Private lChkAccFlag As Integer

    Private dtChkAccDate As Date

    Private strChkAccPersonNo As String

    Private lOPFeeFlag As Integer

    ''' <summary>
    ''' A Decimal amount; Decimal arithmetic keeps base-10 digits exactly, so 0.1 + 0.2 gives 0.3
    ''' with no binary rounding error.
    ''' </summary>
    Private cChgFeeAmount As Decimal

    Private lAllowInvoFlag As Integer

    Private dtAllowInvoDate As Date

    Private strAllowInvoPersonNo As String

    Private strCusBLCode As String

    Private lAllowOrderFlag As Integer

    Private dtAllowOrderDate As Date

    Private strAllowOrderPersonNo As String

    Private lOrderIngFlag As Integer

    Private dtOrderIngDate As Date

    Private strOrderIngPersonNo As String

    Private lInvoIngFlag As Integer

    Private dtInvoIngDate As Date

    Private strInvoIngPersonNo As String

    Private strJobOperator As String

    Private lCNRemarks1 As Integer

    Private lChannel As Integer

    Private strConsolID As String

    Private strFullNameShipperName As String

    Private strFullNameShipperNo As String

    Private strCNRemarks2 As String

    Private lReturnFlag As Integer

    Private dtReturnDate As Date

    Private strReturnPersonNo As String

    Private strReservationPersonNo As String

    Private strArrivalNoticePersonNo As String

    Private lMailCount As Integer

    Private lMatchFlag As Integer

    Private dtMatchDate As Date

    Private strMatchPersonNo As String

    Private dtJOBOperDate As Date

    Private strCusMLCode As String

    Private strShipCompanyNo As String

    Private lHPayWayNo As Integer

    Private lHbillPort As Integer

    Private strContractNo As String

    Private strHTradeCorpNo As String

    Private strHOwnCorpNo As String

    Private strHAgentNo As String

    Private strDestCorpNo As String

    Private strHTransTeam As String

    Private lHPreferential As Integer

    Private strHTradeModeNo As String

    Private strHCutModeNo As String

    Private strHOriginCode As String

    Private dtHTxtBLDate As Date

    Private lJoabBox As Integer

    Private strJoabBoxCheck As String

    Private strCosetAddress As String

    Private dtCosetDate As Date

    Private dtCancelDate As Date

    Private dtAvoidBoxDate As Date

    Private strTradeAreadNo As String

    Private strTradeCountryNo As String

    Private dtSigningDate As Date

    Private strPackageNo As String

    Private lFreeDateType As Integer

    Private lHbBusinessType As Integer

    Private lOrderSDFlag As Integer

    Private lMTSDFlag As Integer

    Private lTrkConSDFlag As Integer

#End Region

#Region "Class Functions"
    ''' <summary>
    ''' Runs SetDefaultNew and nothing else. No service is bound here; SetService is the method in
    ''' this class that binds one.
    ''' </summary>
    Public Sub New()
        ' VB runs the parameterless base constructor before this line, so SetDefaultNew runs on an
        ' object whose SysBaseCargo part is already built.
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Binds the database service only if it reports a live connection. Returns True after binding.
    ''' When DB_IsConnect() is not True, it returns False and leaves G_objService as it was. Passing
    ''' Nothing throws NullReferenceException at the connection check, before anything is assigned.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.[SysServer]) As Boolean
        ' The connection is checked on every call, not cached, so a service that was connected on
        ' an earlier call is tested again here.
        If objSvc.DB_IsConnect() = True Then
            ' Stores the reference passed in. The argument is ByRef, but this method never assigns
            ' objSvc, so the caller's variable is left as it was.
            G_objService = objSvc
            ' Assigning to the function name sets the return value without leaving the method;
            ' control falls through the End If to End Function.
            SetService = True
        Else
            ' Returns False rather than throwing. A caller that ignores the result keeps working
            ' with whatever service was bound before, or with none.
            SetService = False
        End If
    End Function

#End Region

#Region "Class Properties"
    ''' <summary>
    ''' Status of this object, held in lObjStatus. Unlike the data properties below, its setter
    ''' never calls ChangeObjStatus, so assigning a status does not itself count as an edit. The
    ''' inequality check only skips a store of the value already held; the result is the same either
    ''' way.
    ''' </summary>
    Public Property ObjStatus As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' The parentheses only group the expression; the field's current enum value is
            ' returned as is.
            Return ( Me.lObjStatus )

        End Get
        Set(Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Enum values compare by their underlying number, so two constants that share a number
            ' count as equal here and the store is skipped.
            If Me.lObjStatus <> Value Then
                ' Only this store runs on a differing value; nothing else in the object is updated
                ' when the status moves.
                Me.lObjStatus = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Read-only view of strErrorMsg. Callers cannot set or clear it through this property, so any
    ''' reset has to happen inside the class.
    ''' </summary>
    Public ReadOnly Property ErrorMessage As String
        Get
            ' Returns the field directly, so a caller sees whatever text the class stored last;
            ' nothing here formats, trims or clears it.
            Return ( Me.strErrorMsg )

        End Get
    End Property

    ''' <summary>
    ''' Record key. The setter stores the value every time and never calls ChangeObjStatus, so
    ''' loading or reassigning the key does not mark the object as changed, even when the new key
    ''' differs from the old one.
    ''' </summary>
    Public Property HBillID As Integer
        Get
            ' Reading the key has no side effect and works whether or not a service has been bound
            ' through SetService.
            Return ( Me.lHBillID )

        End Get
        Set(Value As Integer)
            ' Any Integer is stored, including 0 and negative numbers; no check ties this key to
            ' OrderBillID or any other link field.
            Me.lHBillID = Value

        End Set
    End Property

    ''' <summary>
    ''' Tracked link. Every tracked property below repeats this setter's pattern: compare, store,
    ''' then call ChangeObjStatus only when the value actually differs. With the field at 120,
    ''' assigning 120 does nothing, while assigning 121 stores 121 and calls ChangeObjStatus once.
    ''' </summary>
    Public Property OrderBillID As Integer
        Get
            ' Before any assignment this returns whatever value SetDefaultNew left in the field.
            Return ( Me.lOrderBillID )

        End Get
        Set(Value As Integer)
            ' Assigning Nothing to an Integer gives 0, so clearing a field that already holds 0 is
            ' not a change and does not mark the object.
            If Me.lOrderBillID <> Value Then
                Me.lOrderBillID = Value
                ' The field is stored before ChangeObjStatus runs, so any read of this property
                ' from inside that call already returns the new value. Swapping these two lines
                ' would let such a read see the old value.
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderCargoNameID As Integer
        Get
            Return ( Me.lOrderCargoNameID )

        End Get
        Set(Value As Integer)
            ' Integer inequality involves no conversion, so going from Integer.MaxValue to
            ' Integer.MinValue is simply unequal and is stored like any other change.
            If Me.lOrderCargoNameID <> Value Then
                Me.lOrderCargoNameID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderCustomID As Integer
        Get
            Return ( Me.lOrderCustomID )

        End Get
        Set(Value As Integer)
            ' Assigning the same value twice in a row calls ChangeObjStatus on the first
            ' assignment only; the second finds the field already equal and does nothing.
            If Me.lOrderCustomID <> Value Then
                Me.lOrderCustomID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderProfitID As Integer
        Get
            Return ( Me.lOrderProfitID )

        End Get
        Set(Value As Integer)
            ' The link is stored without checking it against any other field, so it may point
            ' elsewhere than OrderCustomID or OrderCustomerID.
            If Me.lOrderProfitID <> Value Then
                Me.lOrderProfitID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderCustomerID As Integer
        Get
            Return ( Me.lOrderCustomerID )

        End Get
        Set(Value As Integer)
            ' OrderCustomerID and OrderCustomID are separate fields; writing one leaves the other
            ' as it was.
            If Me.lOrderCustomerID <> Value Then
                Me.lOrderCustomerID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderQuantityID As Integer
        Get
            Return ( Me.lOrderQuantityID )

        End Get
        Set(Value As Integer)
            ' The quantity and sub-quantity links are independent, so changing OrderQuantityID
            ' leaves OrderSubQtyID as it stood.
            If Me.lOrderQuantityID <> Value Then
                Me.lOrderQuantityID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderSubQtyID As Integer
        Get
            Return ( Me.lOrderSubQtyID )

        End Get
        Set(Value As Integer)
            If Me.lOrderSubQtyID <> Value Then
                Me.lOrderSubQtyID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderAirID As Integer
        Get
            Return ( Me.lOrderAirID )

        End Get
        Set(Value As Integer)
            ' A caller that sets several links in a row triggers ChangeObjStatus once for each
            ' property that actually changes, not once for the batch. Three differing links give
            ' three calls.
            If Me.lOrderAirID <> Value Then
                Me.lOrderAirID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderShipperID As Integer
        Get
            Return ( Me.lOrderShipperID )

        End Get
        Set(Value As Integer)
            If Me.lOrderShipperID <> Value Then
                Me.lOrderShipperID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderPortID As Integer
        Get
            Return ( Me.lOrderPortID )

        End Get
        Set(Value As Integer)
            ' Going from 0 to 5 calls ChangeObjStatus; going from 5 back to 0 calls it again,
            ' since each differs from the value then stored.
            If Me.lOrderPortID <> Value Then
                Me.lOrderPortID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TruckBillID As Integer
        Get
            Return ( Me.lTruckBillID )

        End Get
        Set(Value As Integer)
            ' Nothing is done to OrderBillID or any other Order link when the truck link changes.
            If Me.lTruckBillID <> Value Then
                Me.lTruckBillID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderDangerID As Integer
        Get
            Return ( Me.lOrderDangerID )

        End Get
        Set(Value As Integer)
            If Me.lOrderDangerID <> Value Then
                Me.lOrderDangerID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderStockID As Integer
        Get
            Return ( Me.lOrderStockID )

        End Get
        Set(Value As Integer)
            ' Same compare-then-store order as the links above. Writing 7 over 7 leaves the object
            ' unmarked, while writing 8 over 7 marks it.
            If Me.lOrderStockID <> Value Then
                Me.lOrderStockID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderDisVslvoyageID As Integer
        Get
            Return ( Me.lOrderDisVslvoyageID )

        End Get
        Set(Value As Integer)
            ' The discharge link is held apart from OrderVslvoyageID; setting one never updates
            ' the other.
            If Me.lOrderDisVslvoyageID <> Value Then
                Me.lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLType As Integer
        Get
            Return ( Me.lHBLType )

        End Get
        Set(Value As Integer)
            ' No range or membership check is made on the type code, so an Integer with no meaning
            ' elsewhere is still stored and marks a change.
            If Me.lHBLType <> Value Then
                Me.lHBLType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' VB string comparison with &lt;&gt; treats Nothing and "" as equal, so moving between them is
    ''' not a change and does not mark the object. The comparison follows the file's Option Compare
    ''' setting. Under the default Binary setting, changing "ab" to "AB" counts as a change, and so
    ''' does adding a trailing space, since "AB" and "AB " are not equal.
    ''' </summary>
    Public Property MasterCode As String
        Get
            Return ( Me.strMasterCode )

        End Get
        Set(Value As String)
            ' String is immutable in .NET, so keeping the caller's reference is enough; later work
            ' on the caller's side cannot alter the stored code.
            If Me.strMasterCode <> Value Then
                Me.strMasterCode = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MBLCode As String
        Get
            Return ( Me.strMBLCode )

        End Get
        Set(Value As String)
            ' No length or format check is applied; a code of any length, including one made only
            ' of spaces, is stored when it differs.
            If Me.strMBLCode <> Value Then
                Me.strMBLCode = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property BLCode As String
        Get
            Return ( Me.strBLCode )

        End Get
        Set(Value As String)
            ' Going from "A1" to "A1 " stores the new value and marks the object, because the
            ' trailing space makes the strings unequal.
            If Me.strBLCode <> Value Then
                Me.strBLCode = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ReferenceCode As String
        Get
            Return ( Me.strReferenceCode )

        End Get
        Set(Value As String)
            ' Setting Nothing over a stored "" does nothing, while setting "X" over Nothing stores
            ' "X" and calls ChangeObjStatus.
            If Me.strReferenceCode <> Value Then
                Me.strReferenceCode = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBarCode As String
        Get
            Return ( Me.strHBarCode )

        End Get
        Set(Value As String)
            ' Stored as text, so leading zeros in a numeric-looking code such as "00123" are kept
            ' as given.
            If Me.strHBarCode <> Value Then
                Me.strHBarCode = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBillPayType As Integer
        Get
            Return ( Me.lHBillPayType )

        End Get
        Set(Value As Integer)
            ' An Integer code with no check against HTransModeType or either pay-mode type; each
            ' is stored on its own.
            If Me.lHBillPayType <> Value Then
                Me.lHBillPayType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HTransModeType As Integer
        Get
            Return ( Me.lHTransModeType )

        End Get
        Set(Value As Integer)
            If Me.lHTransModeType <> Value Then
                Me.lHTransModeType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HMstPayModeType As Integer
        Get
            Return ( Me.lHMstPayModeType )

        End Get
        Set(Value As Integer)
            ' HMstPayModeType and HSubPayModeType are separate Integers, and writing one never
            ' touches the other or HMstPayModeName.
            If Me.lHMstPayModeType <> Value Then
                Me.lHMstPayModeType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HSubPayModeType As Integer
        Get
            Return ( Me.lHSubPayModeType )

        End Get
        Set(Value As Integer)
            If Me.lHSubPayModeType <> Value Then
                Me.lHSubPayModeType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Date equality compares only the tick count, so two values that differ only in Kind are equal
    ''' and do not mark a change. An unset Date field holds #1/1/0001#, and assigning Nothing
    ''' produces that same value, so clearing a date that was never set is not a change.
    ''' </summary>
    Public Property MakingDate As Date
        Get
            Return ( Me.dtMakingDate )

        End Get
        Set(Value As Date)
            ' Going from 10:00:00 to 10:00:01 on the same day is a different value, so it is
            ' stored and marks the object.
            If Me.dtMakingDate <> Value Then
                Me.dtMakingDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            Return ( Me.strMakingPersonNo )

        End Get
        Set(Value As String)
            ' Stored on its own; setting MakingDate does not fill this person number, and writing
            ' this does not stamp a date.
            If Me.strMakingPersonNo <> Value Then
                Me.strMakingPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Goes through the same tracked path as the data it stamps. Writing a different date here on
    ''' an object with no other edits still marks it as changed.
    ''' </summary>
    Public Property LatestDate As Date
        Get
            Return ( Me.dtLatestDate )

        End Get
        Set(Value As Date)
            ' A caller that stamps the current time on each save almost always passes a different
            ' value, so this setter nearly always marks the object.
            If Me.dtLatestDate <> Value Then
                Me.dtLatestDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property LatestPersonNo As String
        Get
            Return ( Me.strLatestPersonNo )

        End Get
        Set(Value As String)
            If Me.strLatestPersonNo <> Value Then
                Me.strLatestPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' This Integer status is tracked like data: a differing value calls ChangeObjStatus, which
    ''' assigning ObjStatus never does.
    ''' </summary>
    Public Property StatusHBillType As Integer
        Get
            Return ( Me.lStatusHBillType )

        End Get
        Set(Value As Integer)
            ' Any Integer is accepted and stored; nothing ties this value to ObjStatus or changes
            ' ObjStatus when it moves.
            If Me.lStatusHBillType <> Value Then
                Me.lStatusHBillType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLNote As String
        Get
            Return ( Me.strHBLNote )

        End Get
        Set(Value As String)
            ' HBLNote and HBillNote are separate fields; writing one never copies into the other.
            If Me.strHBLNote <> Value Then
                Me.strHBLNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBillNote As String
        Get
            Return ( Me.strHBillNote )

        End Get
        Set(Value As String)
            ' A note of a single space differs from "" and Nothing, so it is stored and marks the
            ' object.
            If Me.strHBillNote <> Value Then
                Me.strHBillNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property ClassNo As String
        Get
            Return ( Me.strClassNo )

        End Get
        Set(Value As String)
            ' Compared as a string, so "01" and "1" are different values here even if a caller
            ' treats them as the same class.
            If Me.strClassNo <> Value Then
                Me.strClassNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' The flag, date and person number each mark the object on their own. Setting HBLCloseFlag,
    ''' HBLCloseDate and HBLClosePersonNo each to a new value calls ChangeObjStatus three times.
    ''' Setting them to the values they already hold calls it zero times.
    ''' </summary>
    Public Property HBLCloseFlag As Integer
        Get
            Return ( Me.lHBLCloseFlag )

        End Get
        Set(Value As Integer)
            ' Setting the flag does not stamp HBLCloseDate or HBLClosePersonNo; a caller that
            ' wants all three filled must write each one.
            If Me.lHBLCloseFlag <> Value Then
                Me.lHBLCloseFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLCloseDate As Date
        Get
            Return ( Me.dtHBLCloseDate )

        End Get
        Set(Value As Date)
            ' Clearing a date that was set, by assigning Nothing, stores #1/1/0001# and marks the
            ' object, because that differs from the stored date.
            If Me.dtHBLCloseDate <> Value Then
                Me.dtHBLCloseDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLClosePersonNo As String
        Get
            Return ( Me.strHBLClosePersonNo )

        End Get
        Set(Value As String)
            ' Stored without any check that HBLCloseFlag is set, so a close person can exist while
            ' the flag stays at its default.
            If Me.strHBLClosePersonNo <> Value Then
                Me.strHBLClosePersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLOverFlag As Integer
        Get
            Return ( Me.lHBLOverFlag )

        End Get
        Set(Value As Integer)
            ' Held apart from HBLCloseFlag; the two flags can take any pair of values, since
            ' neither setter reads the other.
            If Me.lHBLOverFlag <> Value Then
                Me.lHBLOverFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLOverDate As Date
        Get
            Return ( Me.dtHBLOverDate )

        End Get
        Set(Value As Date)
            ' Stored without comparing it to HBLCloseDate, so an over date earlier than the close
            ' date is accepted.
            If Me.dtHBLOverDate <> Value Then
                Me.dtHBLOverDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLOverPersonNo As String
        Get
            Return ( Me.strHBLOverPersonNo )

        End Get
        Set(Value As String)
            If Me.strHBLOverPersonNo <> Value Then
                Me.strHBLOverPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderBillIDsBitCount As Integer
        Get
            Return ( Me.lOrderBillIDsBitCount )

        End Get
        Set(Value As Integer)
            ' No relation to any ID field is enforced; the count is whatever the caller last
            ' assigned.
            If Me.lOrderBillIDsBitCount <> Value Then
                Me.lOrderBillIDsBitCount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CommitFlag As Integer
        Get
            Return ( Me.lCommitFlag )

        End Get
        Set(Value As Integer)
            ' The flag alone changes; CommitDate and CommitPersonNo keep their values until
            ' written through their own properties.
            If Me.lCommitFlag <> Value Then
                Me.lCommitFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CommitDate As Date
        Get
            Return ( Me.dtCommitDate )

        End Get
        Set(Value As Date)
            ' Compared by ticks, so the same instant written with a different Kind is treated as
            ' no change and the old Kind stays stored.
            If Me.dtCommitDate <> Value Then
                Me.dtCommitDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property CommitPersonNo As String
        Get
            Return ( Me.strCommitPersonNo )

        End Get
        Set(Value As String)
            If Me.strCommitPersonNo <> Value Then
                Me.strCommitPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property GrantFlag As Integer
        Get
            Return ( Me.lGrantFlag )

        End Get
        Set(Value As Integer)
            ' The grant flag, date and person follow the same pattern as the commit trio: three
            ' separate fields, each marking the object on its own.
            If Me.lGrantFlag <> Value Then
                Me.lGrantFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property GrantDate As Date
        Get
            Return ( Me.dtGrantDate )

        End Get
        Set(Value As Date)
            If Me.dtGrantDate <> Value Then
                Me.dtGrantDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property GrantPersonNo As String
        Get
            Return ( Me.strGrantPersonNo )

        End Get
        Set(Value As String)
            If Me.strGrantPersonNo <> Value Then
                Me.strGrantPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderVslvoyageID As Integer
        Get
            Return ( Me.lOrderVslvoyageID )

        End Get
        Set(Value As Integer)
            ' Independent of OrderDisVslvoyageID; setting this link leaves the discharge link as
            ' it was.
            If Me.lOrderVslvoyageID <> Value Then
                Me.lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLInnerType As Integer
        Get
            Return ( Me.lHBLInnerType )

        End Get
        Set(Value As Integer)
            If Me.lHBLInnerType <> Value Then
                Me.lHBLInnerType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property BLManageNote As String
        Get
            Return ( Me.strBLManageNote )

        End Get
        Set(Value As String)
            ' Any length of text is stored; a note that differs only in letter case counts as a
            ' change under binary comparison.
            If Me.strBLManageNote <> Value Then
                Me.strBLManageNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property BLSalesNo As String
        Get
            Return ( Me.strBLSalesNo )

        End Get
        Set(Value As String)
            ' BLSalesNo is held apart from any other sales number on the object; writing it
            ' updates no other field.
            If Me.strBLSalesNo <> Value Then
                Me.strBLSalesNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLDestination As String
        Get
            Return ( Me.strHBLDestination )

        End Get
        Set(Value As String)
            ' The destination text and HBLDestNo are separate; writing one does not look up or
            ' update the other.
            If Me.strHBLDestination <> Value Then
                Me.strHBLDestination = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OrderHBLOpID As Integer
        Get
            Return ( Me.lOrderHBLOpID )

        End Get
        Set(Value As Integer)
            ' Same compare-then-store rule as the other Order links; equal values leave the object
            ' unmarked.
            If Me.lOrderHBLOpID <> Value Then
                Me.lOrderHBLOpID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLDestNo As String
        Get
            Return ( Me.strHBLDestNo )

        End Get
        Set(Value As String)
            ' Stored as a string code with no check that it matches HBLDestination.
            If Me.strHBLDestNo <> Value Then
                Me.strHBLDestNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' No range check is made. Any Integer, including 0 or a negative count, is stored and marks a
    ''' change when it differs from the current value.
    ''' </summary>
    Public Property HBLOriCount As Integer
        Get
            Return ( Me.lHBLOriCount )

        End Get
        Set(Value As Integer)
            If Me.lHBLOriCount <> Value Then
                Me.lHBLOriCount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLCopyCount As Integer
        Get
            Return ( Me.lHBLCopyCount )

        End Get
        Set(Value As Integer)
            ' Copies are counted apart from originals; writing 3 here leaves HBLOriCount as it
            ' was, and the two are never summed.
            If Me.lHBLCopyCount <> Value Then
                Me.lHBLCopyCount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' The name and HMstPayModeType are stored independently. Setting one never updates the other,
    ''' so keeping them consistent is up to the caller. The same holds for IssuePlaceName and
    ''' IssuePlaceNo.
    ''' </summary>
    Public Property HMstPayModeName As String
        Get
            Return ( Me.strHMstPayModeName )

        End Get
        Set(Value As String)
            ' Assigning Nothing over a stored "" is not a change, so clearing an already blank
            ' name does not mark the object.
            If Me.strHMstPayModeName <> Value Then
                Me.strHMstPayModeName = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLDistributeNo As String
        Get
            Return ( Me.strHBLDistributeNo )

        End Get
        Set(Value As String)
            If Me.strHBLDistributeNo <> Value Then
                ' Free text with no format check; any string that differs from the stored one is
                ' kept.
                Me.strHBLDistributeNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLDeliveryType As Integer
        Get
            Return ( Me.lHBLDeliveryType )

        End Get
        Set(Value As Integer)
            If Me.lHBLDeliveryType <> Value Then
                ' An Integer code stored as given; no check against HBLType or the pay-mode types
                ' is made.
                Me.lHBLDeliveryType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property IssueDate As Date
        Get
            Return ( Me.dtIssueDate )

        End Get
        Set(Value As Date)
            ' No order is enforced against OnBrdDate or any other date, so an issue date later
            ' than the on-board date is accepted.
            If Me.dtIssueDate <> Value Then
                Me.dtIssueDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property IssuePlaceNo As String
        Get
            Return ( Me.strIssuePlaceNo )

        End Get
        Set(Value As String)
            If Me.strIssuePlaceNo <> Value Then
                ' Changing the code keeps IssuePlaceName as it was; the name property must be
                ' written separately to stay consistent.
                Me.strIssuePlaceNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property IssuePlaceName As String
        Get
            Return ( Me.strIssuePlaceName )

        End Get
        Set(Value As String)
            If Me.strIssuePlaceName <> Value Then
                Me.strIssuePlaceName = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property PayAtPlace As String
        Get
            Return ( Me.strPayAtPlace )

        End Get
        Set(Value As String)
            If Me.strPayAtPlace <> Value Then
                ' Stored as free text; no link to IssuePlaceNo or IssuePlaceName is kept.
                Me.strPayAtPlace = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OnBrdVslvoy As String
        Get
            Return ( Me.strOnBrdVslvoy )

        End Get
        Set(Value As String)
            If Me.strOnBrdVslvoy <> Value Then
                ' Vessel and voyage are held in one string here, apart from the Integer voyage
                ' links above; writing it changes no link.
                Me.strOnBrdVslvoy = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OnBrdLoading As String
        Get
            Return ( Me.strOnBrdLoading )

        End Get
        Set(Value As String)
            If Me.strOnBrdLoading <> Value Then
                Me.strOnBrdLoading = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property OnBrdDate As Date
        Get
            Return ( Me.dtOnBrdDate )

        End Get
        Set(Value As Date)
            If Me.dtOnBrdDate <> Value Then
                ' Compared by ticks like the other dates, so a later time on the same day counts
                ' as a change.
                Me.dtOnBrdDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property LEACount As Integer
        Get
            Return ( Me.lLEACount )

        End Get
        Set(Value As Integer)
            If Me.lLEACount <> Value Then
                ' LEACount and SEACount are separate Integers; neither setter reads the other, and
                ' negative counts are stored as given.
                Me.lLEACount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property SEACount As Integer
        Get
            Return ( Me.lSEACount )

        End Get
        Set(Value As Integer)
            If Me.lSEACount <> Value Then
                Me.lSEACount = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores scale, so 1.0 and 1.00 compare equal. Changing only the number of
    ''' decimal places therefore does not mark the object, and the field keeps its old scale because
    ''' the new value is never stored.
    ''' </summary>
    Public Property CertifyFlag As Decimal
        Get
            Return ( Me.cCertifyFlag )

        End Get
        Set(Value As Decimal)
            ' An Integer assigned here widens to Decimal without loss, so writing 1 over a stored
            ' 1.0 compares equal and makes no change.
            If Me.cCertifyFlag <> Value Then
                Me.cCertifyFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HOPType As Integer
        Get
            Return ( Me.lHOPType )

        End Get
        Set(Value As Integer)
            ' HOPType and HOPResult are independent; setting a type does not reset the result, and
            ' the reverse also holds.
            If Me.lHOPType <> Value Then
                Me.lHOPType = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HOPResult As Integer
        Get
            Return ( Me.lHOPResult )

        End Get
        Set(Value As Integer)
            If Me.lHOPResult <> Value Then
                Me.lHOPResult = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HDepNo As String
        Get
            Return ( Me.strHDepNo )

        End Get
        Set(Value As String)
            ' HDepNo and HCommitDepNo are separate department codes; writing one leaves the other
            ' as it stood.
            If Me.strHDepNo <> Value Then
                Me.strHDepNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HCommitDepNo As String
        Get
            Return ( Me.strHCommitDepNo )

        End Get
        Set(Value As String)
            If Me.strHCommitDepNo <> Value Then
                Me.strHCommitDepNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HBLConChar As String
        Get
            Return ( Me.strHBLConChar )

        End Get
        Set(Value As String)
            ' A String, so text longer than one character is accepted and stored.
            If Me.strHBLConChar <> Value Then
                Me.strHBLConChar = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcIssueDODate As Date
        Get
            Return ( Me.dtTrcIssueDODate )

        End Get
        Set(Value As Date)
            ' The DO issue and DO change dates are stored apart, with no check that the change
            ' date follows the issue date.
            If Me.dtTrcIssueDODate <> Value Then
                Me.dtTrcIssueDODate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcChangeDODate As Date
        Get
            Return ( Me.dtTrcChangeDODate )

        End Get
        Set(Value As Date)
            If Me.dtTrcChangeDODate <> Value Then
                Me.dtTrcChangeDODate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcReleaseDate As Date
        Get
            Return ( Me.dtTrcReleaseDate )

        End Get
        Set(Value As Date)
            ' Clearing by assigning Nothing stores #1/1/0001# and marks the object only if a
            ' different date was stored.
            If Me.dtTrcReleaseDate <> Value Then
                Me.dtTrcReleaseDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcHBadNote As String
        Get
            Return ( Me.strTrcHBadNote )

        End Get
        Set(Value As String)
            ' A note of any length is stored; comparison is the same string inequality used by the
            ' other text properties.
            If Me.strTrcHBadNote <> Value Then
                Me.strTrcHBadNote = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcHEDIFlag As Integer
        Get
            Return ( Me.lTrcHEDIFlag )

        End Get
        Set(Value As Integer)
            ' An Integer flag with no range check, so values other than 0 and 1 are stored as
            ' given.
            If Me.lTrcHEDIFlag <> Value Then
                Me.lTrcHEDIFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WebHBLFlag As Integer
        Get
            Return ( Me.lWebHBLFlag )

        End Get
        Set(Value As Integer)
            ' Writing the web flag does not stamp WebHBLDate or WebHBLPersonNo; each of the three
            ' is set through its own property.
            If Me.lWebHBLFlag <> Value Then
                Me.lWebHBLFlag = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WebHBLDate As Date
        Get
            Return ( Me.dtWebHBLDate )

        End Get
        Set(Value As Date)
            If Me.dtWebHBLDate <> Value Then
                Me.dtWebHBLDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property WebHBLPersonNo As String
        Get
            Return ( Me.strWebHBLPersonNo )

        End Get
        Set(Value As String)
            ' Stored as text apart from MakingPersonNo and LatestPersonNo; no person field updates
            ' another.
            If Me.strWebHBLPersonNo <> Value Then
                Me.strWebHBLPersonNo = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property TrcCustomDate As Date
        Get
            Return ( Me.dtTrcCustomDate )

        End Get
        Set(Value As Date)
            ' Any date, including #1/1/0001#, is accepted; only equality with the stored value
            ' decides whether the object is marked.
            If Me.dtTrcCustomDate <> Value Then
                Me.dtTrcCustomDate = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HOut1ID As Integer
        Get
            Return ( Me.lHOut1ID )

        End Get
        Set(Value As Integer)
            ' HOut1ID, HOut2ID and HOut3ID are three separate slots; setting one never shifts or
            ' clears the others.
            If Me.lHOut1ID <> Value Then
                Me.lHOut1ID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HOut2ID As Integer
        Get
            Return ( Me.lHOut2ID )

        End Get
        Set(Value As Integer)
            ' Moving a value from HOut1ID into HOut2ID takes two assignments and, when both
            ' differ, two ChangeObjStatus calls.
            If Me.lHOut2ID <> Value Then
                Me.lHOut2ID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

    Public Property HOut3ID As Integer
        Get
            Return ( Me.lHOut3ID )

        End Get
        Set(Value As Integer)
            ' The same compare-then-store rule applies here as in every tracked setter: a
            ' differing Integer is stored first, then ChangeObjStatus runs.
            If Me.lHOut3ID <> Value Then
                Me.lHOut3ID = Value
                ChangeObjStatus()
            End If

        End Set
    End Property

#End Region

End Class
