' Holds one order bill's values in private fields and exposes each through a property, as one
' piece of the partial SvcOrderBill class built on SysBaseCargo. Most data setters compare the
' incoming value with the stored one. Only when they differ do they store it and call
' ChangeObjStatus, so writing back an equal value does nothing. Six setters (DRCode,
' StatusOrderBillType, DepartmentNo, MBLCloseFlag, OverFlag and LockFeeFlag) also append an
' old->new entry to strOBLChangeLog, but only when the old value is non-empty or non-zero and
' ObjStatus is not zero. Those entries take their captions, and StatusOrderBillType its display
' texts, from G_objService, which SetService fills, so a connected service must be in place before
' such a change is made.
Imports ADODB
Imports System.Array
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Imports CalvoBex
Imports CalvoBex.SysConst
Imports CalvoBex.SysGlobal
Imports MyCls = CalvoBex.SysBaseCls.MySysBaseCls
Partial Public Class SvcOrderBill
    Inherits SysBaseCargo

    ' ==============================================================
    ' 文件说明：完成订单帐单类Class的定义
    ' 其它说明: 业务操作及主要业务String用[]，DB表、列则用""
    ' 创建时间：2003/06/10 
    ' ==============================================================

#Region "属性定义"

    ''' <summary>
    ''' Status read by the six logging setters: while it equals zero, changes to the logged
    ''' properties are still stored and marked, but nothing is appended to strOBLChangeLog.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    'DataSource   变量定义
    Private strErrorMsg As String
    ''' <summary>
    ''' Key of this bill; unlike the identifier fields that follow, its property stores a new value
    ''' with no comparison and no ChangeObjStatus call.
    ''' </summary>
    Private lOrderBillID As Integer
    ''' <summary>
    ''' Each Integer identifier from here down starts at 0 before the constructor runs
    ''' SetDefaultNew, and its property calls ChangeObjStatus only when a different value is
    ''' assigned.
    ''' </summary>
    Private lOMSLSOrderID As Integer
    Private lOrderCargoNameID As Integer
    Private lOrderCustomID As Integer
    Private lOrderCustomerID As Integer
    Private lOrderQuantityID As Integer
    Private lOrderSubQtyID As Integer
    Private lOrderProfitID As Integer
    Private lOrderShipperID As Integer
    Private lHBillID As Integer
    Private lOrderAirID As Integer
    Private lOrderSeaID As Integer
    Private lOrderPortID As Integer

    ''' <summary>
    ''' Truck bill identifier; its setter follows the same compare-then-mark rule as the order
    ''' identifiers around it, and none of these identifier changes is logged.
    ''' </summary>
    Private lTruckBillID As Integer

    Private lOrderDangerID As Integer
    Private lOrderStockID As Integer
    Private lOrderDisVslvoyageID As Integer
    Private lOrderVslvoyageID As Integer
    Private lOrderOperateID As Integer
    'Added ---
    Private lAirSeaType As Integer
    'Added ---
    Private lImExType As Integer
    ''' <summary>
    ''' Type codes kept as plain Integers; no setter shown checks their range, so any integer passed
    ''' in is stored as given.
    ''' </summary>
    Private lWholePartType As Integer
    Private lMBLDeliveryType As Integer

    ''' <summary>
    ''' String fields start as Nothing. Visual Basic's string &lt;&gt; treats Nothing and "" as
    ''' equal, so assigning "" to an unset field through its property is not a change and does not
    ''' call ChangeObjStatus.
    ''' </summary>
    Private strOrderBillCode As String
    Private strSubOrderBillCode As String
    Private strDRCode As String
    ''' <summary>
    ''' Only dates whose year is 1900 or later reach this field through MakingDate; an earlier date
    ''' is dropped by the setter.
    ''' </summary>
    Private dtMakingDate As System.DateTime
    Private strMakingPersonNo As String
    Private dtLatestDate As System.DateTime
    Private strLatestPersonNo As String
    ''' <summary>
    ''' Transport and payment type codes; none of their setters writes to the change log, unlike
    ''' StatusOrderBillType.
    ''' </summary>
    Private lTransModeType As Integer
    Private lMstPayModeType As Integer
    Private lSubPayModeType As Integer
    ''' <summary>
    ''' Display name set on its own through MstPayModeName; no setter shown updates it when
    ''' lMstPayModeType changes, or the reverse.
    ''' </summary>
    Private strMstPayModeName As String
    Private strAgentNo As String
    Private strOPNo As String
    Private strSalesNo As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As System.DateTime
    Private dtArriveDate As System.DateTime
    Private strLinerNo As String
    'Added on 05/28/2005 for Air by request -----
    Private strCarrierNo As String
    ''' <summary>
    ''' Carrier and agent codes for air business; plain compare-then-mark setters with no logging.
    ''' </summary>
    Private strAirCarrierCode As String
    Private strOrderAgentNo As String

    'Added on 05/28/2005 for Air by request -----
    Private lStatusOrderBillType As Integer
    ''' <summary>
    ''' Department number, one of the six logged values; a change away from a non-empty number is
    ''' recorded in strOBLChangeLog.
    ''' </summary>
    Private strDepartmentNo As String
    Private strOrderBillNote As String
    Private strMBLNote As String
    ''' <summary>
    ''' The close, over and lock-fee flags each come with a date field and a person field. Each of
    ''' these has its own setter, so changing a flag does not fill in its date or person. Only the
    ''' flag changes are logged.
    ''' </summary>
    Private lMBLCloseFlag As Integer
    Private dtMBLCloseDate As System.DateTime
    Private strMBLClosePersonNo As String
    ''' <summary>
    ''' Second logged flag; it follows the same rule as lMBLCloseFlag, logging only when its old
    ''' value is non-zero.
    ''' </summary>
    Private lOverFlag As Integer
    Private dtOverDate As System.DateTime
    Private strOverPersonNo As String
    Private strClassNo As String
    Private strVessleNameC As String
    ''' <summary>
    ''' Inner type code; compare-then-mark setter, not logged.
    ''' </summary>
    Private lOBLInnerType As Integer
    Private strVessleNo As String
    Private strVessleCode As String
    ''' <summary>
    ''' Port over date; stored as given with no year check, unlike MakingDate.
    ''' </summary>
    Private dtPortOverDate As System.DateTime
    ''' <summary>
    ''' Operation type and result codes; each setter marks the object changed only when the value
    ''' differs.
    ''' </summary>
    Private lOperateType As Integer
    Private lOperateResult As Integer
    Private strOverCode As String
    'Added on 06/20/2005 for include truck manage -----
    Private dtTrcRealETADate As System.DateTime
    ''' <summary>
    ''' Truck dates; any DateTime is stored when it differs, including DateTime.MinValue, since only
    ''' MakingDate filters by year.
    ''' </summary>
    Private dtTrcIssueNotiDate As System.DateTime
    Private dtTrcDeVanDate As System.DateTime
    Private strTrcMBadNote As String
    ''' <summary>
    ''' Integer flag with its own date and person fields, yet unlike lMBLCloseFlag and lOverFlag its
    ''' changes are never logged.
    ''' </summary>
    Private lWebMBLFlag As Integer
    Private dtWebMBLDate As System.DateTime
    Private strWebMBLPersonNo As String
    Private dtTrcATDDate As System.DateTime
    'Added on 06/20/2005 for include truck manage -----
    Private lLockFeeFlag As Integer
    ''' <summary>
    ''' Lock-fee date and person are set separately from lLockFeeFlag; only the flag's changes go to
    ''' the log.
    ''' </summary>
    Private dtLockFeeDate As System.DateTime
    Private strLockFeePersonNo As String
    ''' <summary>
    ''' Five operator numbers, each with an independent property; setting one never touches the
    ''' others.
    ''' </summary>
    Private strOP1No As String
    Private strOP2No As String
    Private strOP3No As String
    Private strOP4No As String
    Private strOP5No As String
    ''' <summary>
    ''' Sub-department and section numbers; unlike strDepartmentNo, changes to these are not logged.
    ''' </summary>
    Private strSubDepNo As String
    Private strSectionNo As String
    ''' <summary>
    ''' Three independent integer identifiers; no setter checks one against another.
    ''' </summary>
    Private lMOut1ID As Integer
    Private lMOut2ID As Integer
    Private lMOut3ID As Integer
    Private lVANType As Integer

    Private dtPreETADate As System.DateTime
    Private strMBarCode As String
    ''' <summary>
    ''' Starts as "" rather than Nothing. Its property replaces it unconditionally and does not call
    ''' ChangeObjStatus.
    ''' </summary>
    Private strSysFlowAtt As String = ""
    ''' <summary>
    ''' Change log filled by the logging setters as caption(old-&gt;new) entries appended back to
    ''' back with no separator. For example, DRCode A1-&gt;B2 and then DepartmentNo D1-&gt;D2 give
    ''' the two entries joined directly. It starts empty and the setters only append to it.
    ''' </summary>
    Private strOBLChangeLog As String = ""

    ''' <summary>
    ''' Truck-bill switch read and written through SysInitTruckBill; it defaults to False and its
    ''' setter does not mark the object changed.
    ''' </summary>
    Private bInitAddTruckBill As Boolean = False
    ''' <summary>
    ''' Defaults to True; exposed through SysInitTruckWithOBLID, whose setter also leaves the object
    ''' status alone.
    ''' </summary>
    Private bInitTruckWithOBLID As Boolean = True

    ''' <summary>
    ''' Single type and customs agent number; plain fields with no logging attached.
    ''' </summary>
    Private lSingleType As Integer
    Private strCusAgentNo As String

#End Region

    ''' <summary>
    ''' Runs SetDefaultNew before any property can be assigned, so callers start from those
    ''' defaults.
    ''' </summary>
    Public Sub New()

        'Set Default Value
        SetDefaultNew()

    End Sub


    ''' <summary>
    ''' Stores objSvc in G_objService and returns True only when DB_IsConnect reports a connection.
    ''' Otherwise it returns False and leaves G_objService as it was. The logging setters read
    ''' captions and sysconst text through G_objService, so it must hold a connected service before
    ''' they log.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' A disconnected service is refused here, so G_objService is only replaced by a service
        ' whose DB_IsConnect was true at this call.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            G_objService = objSvc

            ' True tells the caller the service was stored and is connected.
            Return True
        Else
            ' False: G_objService keeps its previous value, which may still be Nothing.
            Return False
        End If

    End Function


    ''' <summary>
    ''' Plain status accessor; it skips equal values and never calls ChangeObjStatus. A non-zero
    ''' status switches on logging in the six logging setters.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigning the same status twice leaves the field as it was; a new status takes
            ' effect at once for later logging checks.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Read-only view of strErrorMsg with no setter, so only code inside the class can change the
    ''' message.
    ''' </summary>
    ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Free-form attribute string; assignment replaces it with no comparison and no ChangeObjStatus
    ''' call.
    ''' </summary>
    Public Property SysFlowAtt() As String
        Get
            Return strSysFlowAtt
        End Get
        Set(ByVal Value As String)
            strSysFlowAtt = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to bInitAddTruckBill; setting it does not count as a data change.
    ''' </summary>
    Public Property SysInitTruckBill() As Boolean
        Get
            Return bInitAddTruckBill
        End Get
        Set(ByVal Value As Boolean)
            bInitAddTruckBill = Value
        End Set
    End Property

    ''' <summary>
    ''' Passes straight through to bInitTruckWithOBLID, again without marking the object changed.
    ''' </summary>
    Public Property SysInitTruckWithOBLID() As Boolean
        Get
            Return bInitTruckWithOBLID
        End Get
        Set(ByVal Value As Boolean)
            bInitTruckWithOBLID = Value
        End Set
    End Property


    'OrderBillID
    Public Property OrderBillID() As Integer
        'Get OrderBillID
        Get
            Return lOrderBillID
        End Get

        'Set OrderBillID
        Set(ByVal Value As Integer)
            ' Stored directly: no equality check and no ChangeObjStatus, so assigning the key
            ' alone does not flag the object as modified.
            lOrderBillID = Value
        End Set
    End Property

    'OmslsOrderID
    Public Property OMSLSOrderID() As Integer
        'Get OMSLSOrderID
        Get
            Return lOMSLSOrderID
        End Get

        'Set OMSLSOrderID
        Set(ByVal Value As Integer)
            ' Pattern used by the data properties below: compare first, then store and call
            ' ChangeObjStatus. Writing 5 over an existing 5 leaves both the field and the object
            ' status alone.
            If lOMSLSOrderID <> Value Then
                lOMSLSOrderID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderCargoNameID
    Public Property OrderCargoNameID() As Integer
        'Get OrderCargoNameID
        Get
            Return lOrderCargoNameID
        End Get

        'Set OrderCargoNameID
        Set(ByVal Value As Integer)
            If lOrderCargoNameID <> Value Then
                lOrderCargoNameID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderCustomID
    Public Property OrderCustomID() As Integer
        'Get OrderCustomID
        Get
            Return lOrderCustomID
        End Get

        'Set OrderCustomID
        Set(ByVal Value As Integer)
            If lOrderCustomID <> Value Then
                lOrderCustomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderCustomerID
    Public Property OrderCustomerID() As Integer
        'Get OrderCustomerID
        Get
            Return lOrderCustomerID
        End Get

        'Set OrderCustomerID
        Set(ByVal Value As Integer)
            If lOrderCustomerID <> Value Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderQuantityID
    Public Property OrderQuantityID() As Integer
        'Get OrderQuantityID
        Get
            Return lOrderQuantityID
        End Get

        'Set OrderQuantityID
        Set(ByVal Value As Integer)
            ' Like the other identifier setters, a change from 0 to a real id is marked but never
            ' logged.
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderSubQtyID
    Public Property OrderSubQtyID() As Integer
        'Get OrderSubQtyID
        Get
            Return lOrderSubQtyID
        End Get

        'Set OrderSubQtyID
        Set(ByVal Value As Integer)
            If lOrderSubQtyID <> Value Then
                lOrderSubQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderProfitID
    Public Property OrderProfitID() As Integer
        'Get OrderProfitID
        Get
            Return lOrderProfitID
        End Get

        'Set OrderProfitID
        Set(ByVal Value As Integer)
            If lOrderProfitID <> Value Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderShipperID
    Public Property OrderShipperID() As Integer
        'Get OrderShipperID
        Get
            Return lOrderShipperID
        End Get

        'Set OrderShipperID
        Set(ByVal Value As Integer)
            If lOrderShipperID <> Value Then
                lOrderShipperID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'HBillID
    Public Property HBillID() As Integer
        'Get HBillID
        Get
            Return lHBillID
        End Get

        'Set HBillID
        Set(ByVal Value As Integer)
            ' HBillID changes mark the object like any other identifier; no log entry is written.
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderAirID
    Public Property OrderAirID() As Integer
        'Get OrderAirID
        Get
            Return lOrderAirID
        End Get

        'Set OrderAirID
        Set(ByVal Value As Integer)
            If lOrderAirID <> Value Then
                lOrderAirID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderSeaID
    Public Property OrderSeaID() As Integer
        'Get OrderSeaID
        Get
            Return lOrderSeaID
        End Get

        'Set OrderSeaID
        Set(ByVal Value As Integer)
            If lOrderSeaID <> Value Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'OrderPortID
    Public Property OrderPortID() As Integer
        'Get OrderPortID
        Get
            Return lOrderPortID
        End Get

        'Set OrderPortID
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'TruckBillID
    Public Property TruckBillID() As Integer
        'Get TruckBillID
        Get
            Return lTruckBillID
        End Get

        'Set TruckBillID
        Set(ByVal Value As Integer)
            ' TruckBillID is independent of the SysInitTruckBill and SysInitTruckWithOBLID
            ' switches; setting it does not read or change them.
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderDangerID
    Public Property OrderDangerID() As Integer
        'Get OrderDangerID
        Get
            Return lOrderDangerID
        End Get

        'Set OrderDangerID
        Set(ByVal Value As Integer)
            If lOrderDangerID <> Value Then
                lOrderDangerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderStockID
    Public Property OrderStockID() As Integer
        'Get OrderStockID
        Get
            Return lOrderStockID
        End Get

        'Set OrderStockID
        Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderDisVslvoyageID
    Public Property OrderDisVslvoyageID() As Integer
        'Get OrderDisVslvoyageID
        Get
            Return lOrderDisVslvoyageID
        End Get

        'Set OrderDisVslvoyageID
        Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> Value Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'AirSeaType
    Public Property AirSeaType() As Integer
        'Get AirSeaType
        Get
            Return lAirSeaType
        End Get

        'Set AirSeaType
        Set(ByVal Value As Integer)
            ' Mode code compared as Integer; any differing value, including negatives, is stored
            ' and marked.
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'imExType
    Public Property ImExType() As Integer
        'Get imExType
        Get
            Return lImExType
        End Get

        'Set imExType
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'WholePartType
    Public Property WholePartType() As Integer
        'Get WholePartType
        Get
            Return lWholePartType
        End Get

        'Set WholePartType
        Set(ByVal Value As Integer)
            If lWholePartType <> Value Then
                lWholePartType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MBLDeliveryType
    Public Property MBLDeliveryType() As Integer
        'Get MBLDeliveryType
        Get
            Return lMBLDeliveryType
        End Get

        'Set MBLDeliveryType
        Set(ByVal Value As Integer)
            If lMBLDeliveryType <> Value Then
                lMBLDeliveryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderBillCode
    Public Property OrderBillCode() As String
        'Get OrderBillCode
        Get
            Return strOrderBillCode
        End Get

        'Set OrderBillCode
        Set(ByVal Value As String)
            ' Uses VB string <>, so replacing Nothing with "" is not a change, while any other
            ' differing text is stored and marked.
            If strOrderBillCode <> Value Then
                strOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'SubOrderBillCode
    Public Property SubOrderBillCode() As String
        'Get SubOrderBillCode
        Get
            Return strSubOrderBillCode
        End Get

        'Set SubOrderBillCode
        Set(ByVal Value As String)
            If strSubOrderBillCode <> Value Then
                strSubOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'DRCode
    Public Property DRCode() As String
        'Get DRCode
        Get
            Return strDRCode
        End Get

        'Set DRCode
        Set(ByVal Value As String)
            ' Any real change is stored and marked; the log entry below is an extra step taken
            ' only in some cases.
            If strDRCode <> Value Then
                '记录日志DR    2004/05/04
                If strDRCode <> "" And lObjStatus <> 0 Then
                    ' For example, with ObjStatus non-zero, changing A1 to B2 appends the caption
                    ' returned for 1016 followed by (A1->B2).
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1016) & "(" & strDRCode & "->" & Value & ")"
                End If

                ' The old value was already read for the log entry above, so the assignment has to
                ' come after it.
                strDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MakingDate
    Public Property MakingDate() As System.DateTime
        'Get MakingDate
        Get
            Return dtMakingDate
        End Get

        'Set MakingDate
        Set(ByVal Value As System.DateTime)
            ' Equal dates exit early; a differing date can still be dropped silently by the year
            ' check.
            If dtMakingDate <> Value Then
                ' Rejects, for example, DateTime.MinValue (year 1): the field keeps its previous
                ' value and ChangeObjStatus is not called, so the caller gets no sign the value
                ' was refused.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    'MakingPersonNo
    Public Property MakingPersonNo() As String
        'Get MakingPersonNo
        Get
            Return strMakingPersonNo
        End Get

        'Set MakingPersonNo
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'LatestDate
    Public Property LatestDate() As System.DateTime
        'Get LatestDate
        Get
            Return dtLatestDate
        End Get

        'Set LatestDate
        Set(ByVal Value As System.DateTime)
            ' No year check here, unlike MakingDate: any differing DateTime is stored.
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'LatestPersonNo
    Public Property LatestPersonNo() As String
        'Get LatestPersonNo
        Get
            Return strLatestPersonNo
        End Get

        'Set LatestPersonNo
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'TransModeType
    Public Property TransModeType() As Integer
        'Get TransModeType
        Get
            Return lTransModeType
        End Get

        'Set TransModeType
        Set(ByVal Value As Integer)
            ' Transport mode code; not logged, whatever its old value.
            If lTransModeType <> Value Then
                lTransModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MstPayModeType
    Public Property MstPayModeType() As Integer
        'Get MstPayModeType
        Get
            Return lMstPayModeType
        End Get

        'Set MstPayModeType
        Set(ByVal Value As Integer)
            If lMstPayModeType <> Value Then
                lMstPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'SubPayModeType
    Public Property SubPayModeType() As Integer
        'Get SubPayModeType
        Get
            Return lSubPayModeType
        End Get

        'Set SubPayModeType
        Set(ByVal Value As Integer)
            If lSubPayModeType <> Value Then
                lSubPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'AgentNo
    Public Property AgentNo() As String
        'Get AgentNo
        Get
            Return strAgentNo
        End Get

        'Set AgentNo
        Set(ByVal Value As String)
            ' Agent number; a change is stored and marked with no log entry, unlike DepartmentNo.
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OPNo
    Public Property OPNo() As String
        'Get OPNo
        Get
            Return strOPNo
        End Get

        'Set OPNo
        Set(ByVal Value As String)
            If strOPNo <> Value Then
                strOPNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'SalesNo
    Public Property SalesNo() As String
        'Get SalesNo
        Get
            Return strSalesNo
        End Get

        'Set SalesNo
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'VessleName
    Public Property VessleName() As String
        'Get VessleName
        Get
            Return strVessleName
        End Get

        'Set VessleName
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'Voyage
    Public Property Voyage() As String
        'Get Voyage
        Get
            Return strVoyage
        End Get

        'Set Voyage
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'ShippingDate
    Public Property ShippingDate() As System.DateTime
        'Get ShippingDate
        Get
            Return dtShippingDate
        End Get

        'Set ShippingDate
        Set(ByVal Value As System.DateTime)
            ' Shipping date accepts any differing DateTime, with no lower bound.
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'ArriveDate
    Public Property ArriveDate() As System.DateTime
        'Get ArriveDate
        Get
            Return dtArriveDate
        End Get

        'Set ArriveDate
        Set(ByVal Value As System.DateTime)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'LinerNo
    Public Property LinerNo() As String
        'Get LinerNo
        Get
            Return strLinerNo
        End Get

        'Set LinerNo
        Set(ByVal Value As String)
            If strLinerNo <> Value Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'Added on 05/28/2005 for Air by request -----
    'CarrierNo
    Public Property CarrierNo() As String
        'Get CarrierNo
        Get
            Return strCarrierNo
        End Get

        'Set CarrierNo
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'AirCarrierCode
    Public Property AirCarrierCode() As String
        'Get AirCarrierCode
        Get
            Return strAirCarrierCode
        End Get

        'Set AirCarrierCode
        Set(ByVal Value As String)
            If strAirCarrierCode <> Value Then
                strAirCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderAgentNo
    Public Property OrderAgentNo() As String
        'Get OrderAgentNo
        Get
            Return strOrderAgentNo
        End Get

        'Set OrderAgentNo
        Set(ByVal Value As String)
            If strOrderAgentNo <> Value Then
                strOrderAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'Added on 05/28/2005 for Air by request -----

    'StatusOrderBillType
    Public Property StatusOrderBillType() As Integer
        'Get StatusOrderBillType
        Get
            Return lStatusOrderBillType
        End Get

        'Set StatusOrderBillType
        Set(ByVal Value As Integer)
            ' A changed status is always stored and marked; the two database lookups inside run
            ' only when the change is logged.
            If lStatusOrderBillType <> Value Then
                '记录日志DR    2004/05/04
                If lStatusOrderBillType <> 0 And lObjStatus <> 0 Then
                    Dim rsGetValue As ADODB.Recordset
                    Dim userStatus As String = ""
                    Dim strMstcontent As String = ""

                    ' Reads the old status's display text from sysconst under convertidx 93, with
                    ' the status number placed straight into the SQL text; this needs G_objService
                    ' to be set.
                    rsGetValue = G_objService.DB_ExecSelectSQL("Select language0 From sysconst  Where convertidx=93 and  constvalue=" & lStatusOrderBillType, False)
                    ' If a row matches, its language0 column passed through SB_MyTrim becomes the
                    ' text shown in the log.
                    If Not rsGetValue.EOF() Then
                        userStatus = G_objService.SB_MyTrim(rsGetValue.Fields("language0").Value)
                    Else
                        ' No matching row: the status number itself, passed through SB_MyTrim, is
                        ' used instead of a text.
                        userStatus = G_objService.SB_MyTrim(lStatusOrderBillType)
                    End If
                    ' The recordset variable is reused for the second query, so the first result
                    ' is closed here.
                    rsGetValue.Close()
                    ' Same lookup for the incoming value, so both sides of the entry come from the
                    ' same source.
                    rsGetValue = G_objService.DB_ExecSelectSQL("Select language0 From sysconst  Where convertidx=93 and  constvalue=" & Value, False)
                    If Not rsGetValue.EOF() Then
                        strMstcontent = G_objService.SB_MyTrim(rsGetValue.Fields("language0").Value)
                    Else
                        strMstcontent = G_objService.SB_MyTrim(Value)
                    End If
                    ' Closed before the entry is built; only the two strings are kept.
                    rsGetValue.Close()

                    ' For example, moving from 2 to 3 when both have rows gives the caption
                    ' returned for 1041 followed by (text of 2->text of 3). A missing row puts the
                    ' number in that place.
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1041) & "(" & userStatus & "->" & strMstcontent & ")"
                End If

                ' Stored only after both lookups, because the first lookup needs the old value
                ' still in the field.
                lStatusOrderBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'DepartmentNo
    Public Property DepartmentNo() As String
        'Get DepartmentNo
        Get
            Return strDepartmentNo
        End Get

        'Set DepartmentNo
        Set(ByVal Value As String)
            ' Same flow as DRCode: any change is stored and marked, with logging as an extra step.
            If strDepartmentNo <> Value Then
                '记录日志DR    2004/05/04
                If strDepartmentNo <> "" And lObjStatus <> 0 Then
                    ' The entry uses the caption returned for 1042 and the raw old and new
                    ' department numbers.
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1042) & "(" & strDepartmentNo & "->" & Value & ")"
                End If

                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderBillNote
    Public Property OrderBillNote() As String
        'Get OrderBillNote
        Get
            Return strOrderBillNote
        End Get

        'Set OrderBillNote
        Set(ByVal Value As String)
            If strOrderBillNote <> Value Then
                strOrderBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MBLNote
    Public Property MBLNote() As String
        'Get MBLNote
        Get
            Return strMBLNote
        End Get

        'Set MBLNote
        Set(ByVal Value As String)
            If strMBLNote <> Value Then
                strMBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MBLCloseFlag
    Public Property MBLCloseFlag() As Integer
        'Get MBLCloseFlag
        Get
            Return lMBLCloseFlag
        End Get

        'Set MBLCloseFlag
        Set(ByVal Value As Integer)
            ' Logging uses the flag's old value, so this check runs before the assignment below.
            If lMBLCloseFlag <> Value Then
                '记录日志     2004/01/12
                If lMBLCloseFlag <> 0 And lObjStatus <> 0 Then
                    ' Both numbers are written with ToString, so the entry shows the raw flag
                    ' values rather than looked-up texts.
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1045) & "(" & lMBLCloseFlag.ToString & "->" & Value.ToString & ")"
                End If
                ' MBLCloseDate and MBLClosePersonNo are not set here; callers set them through
                ' their own properties.
                lMBLCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MBLCloseDate
    Public Property MBLCloseDate() As System.DateTime
        'Get MBLCloseDate
        Get
            Return dtMBLCloseDate
        End Get

        'Set MBLCloseDate
        Set(ByVal Value As System.DateTime)
            ' Close date is set independently of MBLCloseFlag and is not logged.
            If dtMBLCloseDate <> Value Then
                dtMBLCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MBLClosePersonNo
    Public Property MBLClosePersonNo() As String
        'Get MBLClosePersonNo
        Get
            Return strMBLClosePersonNo
        End Get

        'Set MBLClosePersonNo
        Set(ByVal Value As String)
            If strMBLClosePersonNo <> Value Then
                strMBLClosePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OverFlag
    Public Property OverFlag() As Integer
        'Get OverFlag
        Get
            Return lOverFlag
        End Get

        'Set OverFlag
        Set(ByVal Value As Integer)
            ' Same flow as MBLCloseFlag: a differing value is always stored and marked.
            If lOverFlag <> Value Then
                '记录日志     2004/01/12
                If lOverFlag <> 0 And lObjStatus <> 0 Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1048) & "(" & lOverFlag.ToString & "->" & Value.ToString & ")"
                End If
                ' OverDate and OverPersonNo stay as they were; only the flag changes here.
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OverDate
    Public Property OverDate() As System.DateTime
        'Get OverDate
        Get
            Return dtOverDate
        End Get

        'Set OverDate
        Set(ByVal Value As System.DateTime)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OverPersonNo
    Public Property OverPersonNo() As String
        'Get OverPersonNo
        Get
            Return strOverPersonNo
        End Get

        'Set OverPersonNo
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'ClassNo
    Public Property ClassNo() As String
        'Get ClassNo
        Get
            Return strClassNo
        End Get

        'Set ClassNo
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'VessleNameC
    Public Property VessleNameC() As String
        'Get VessleNameC
        Get
            Return strVessleNameC
        End Get

        'Set VessleNameC
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OBLInnerType
    Public Property OBLInnerType() As Integer
        'Get OBLInnerType
        Get
            Return lOBLInnerType
        End Get

        'Set OBLInnerType
        Set(ByVal Value As Integer)
            ' Inner type code; not part of the logged set.
            If lOBLInnerType <> Value Then
                lOBLInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderOperateID
    Public Property OrderOperateID() As Integer
        'Get OrderOperateID
        Get
            Return lOrderOperateID
        End Get

        'Set OrderOperateID
        Set(ByVal Value As Integer)
            If lOrderOperateID <> Value Then
                lOrderOperateID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'VessleNo
    Public Property VessleNo() As String
        'Get VessleNo
        Get
            Return strVessleNo
        End Get

        'Set VessleNo
        Set(ByVal Value As String)
            If strVessleNo <> Value Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'VessleCode
    Public Property VessleCode() As String
        'Get VessleCode
        Get
            Return strVessleCode
        End Get

        'Set VessleCode
        Set(ByVal Value As String)
            If strVessleCode <> Value Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'PortOverDate
    Public Property PortOverDate() As System.DateTime
        'Get PortOverDate
        Get
            Return dtPortOverDate
        End Get

        'Set PortOverDate
        Set(ByVal Value As System.DateTime)
            ' Port over date; no year filter, unlike MakingDate.
            If dtPortOverDate <> Value Then
                dtPortOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OperateType
    Public Property OperateType() As Integer
        'Get OperateType
        Get
            Return lOperateType
        End Get

        'Set OperateType
        Set(ByVal Value As Integer)
            ' Operation type; a differing value marks the object with no log entry.
            If lOperateType <> Value Then
                lOperateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OperateResult
    Public Property OperateResult() As Integer
        'Get OperateResult
        Get
            Return lOperateResult
        End Get

        'Set OperateResult
        Set(ByVal Value As Integer)
            If lOperateResult <> Value Then
                lOperateResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OrderVslvoyageID
    Public Property OrderVslvoyageID() As Integer
        'Get OrderVslvoyageID
        Get
            Return lOrderVslvoyageID
        End Get

        'Set OrderVslvoyageID
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OverCode
    Public Property OverCode() As String
        'Get OverCode
        Get
            Return strOverCode
        End Get

        'Set OverCode
        Set(ByVal Value As String)
            If strOverCode <> Value Then
                strOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'Added on 06/20/2005 for include truck manage -----
    'TrcRealETADate
    Public Property TrcRealETADate() As System.DateTime
        'Get TrcRealETADate
        Get
            Return dtTrcRealETADate
        End Get

        'Set TrcRealETADate
        Set(ByVal Value As System.DateTime)
            ' Truck ETA date; stored as given when it differs.
            If dtTrcRealETADate <> Value Then
                dtTrcRealETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'TrcIssueNotiDate
    Public Property TrcIssueNotiDate() As System.DateTime
        'Get TrcIssueNotiDate
        Get
            Return dtTrcIssueNotiDate
        End Get

        'Set TrcIssueNotiDate
        Set(ByVal Value As System.DateTime)
            If dtTrcIssueNotiDate <> Value Then
                dtTrcIssueNotiDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'TrcDeVanDate
    Public Property TrcDeVanDate() As System.DateTime
        'Get TrcDeVanDate
        Get
            Return dtTrcDeVanDate
        End Get

        'Set TrcDeVanDate
        Set(ByVal Value As System.DateTime)
            If dtTrcDeVanDate <> Value Then
                dtTrcDeVanDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'TrcMBadNote
    Public Property TrcMBadNote() As String
        'Get TrcMBadNote
        Get
            Return strTrcMBadNote
        End Get

        'Set TrcMBadNote
        Set(ByVal Value As String)
            If strTrcMBadNote <> Value Then
                strTrcMBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'WebMBLFlag
    Public Property WebMBLFlag() As Integer
        'Get WebMBLFlag
        Get
            Return lWebMBLFlag
        End Get

        'Set WebMBLFlag
        Set(ByVal Value As Integer)
            ' Integer flag with no logging, even when it leaves a non-zero value.
            If lWebMBLFlag <> Value Then
                lWebMBLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'WebMBLDate
    Public Property WebMBLDate() As System.DateTime
        'Get WebMBLDate
        Get
            Return dtWebMBLDate
        End Get

        'Set WebMBLDate
        Set(ByVal Value As System.DateTime)
            If dtWebMBLDate <> Value Then
                dtWebMBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'WebMBLPersonNo
    Public Property WebMBLPersonNo() As String
        'Get WebMBLPersonNo
        Get
            Return strWebMBLPersonNo
        End Get

        'Set WebMBLPersonNo
        Set(ByVal Value As String)
            If strWebMBLPersonNo <> Value Then
                strWebMBLPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'Added on 06/20/2005 for include truck manage -----

    Public Property MstPayModeName() As String
        'Get MstPayModeName
        Get
            Return strMstPayModeName
        End Get

        'Set MstPayModeName
        Set(ByVal Value As String)
            ' Plain compare-then-mark setter; it does not look up or check the name against
            ' MstPayModeType.
            If strMstPayModeName <> Value Then
                strMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'TrcATDDate
    Public Property TrcATDDate() As System.DateTime
        'Get TrcATDDate
        Get
            Return dtTrcATDDate
        End Get

        'Set TrcATDDate
        Set(ByVal Value As System.DateTime)
            ' Truck ATD date; any differing DateTime is stored and marked.
            If dtTrcATDDate <> Value Then
                dtTrcATDDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property LockFeeFlag() As Integer
        'Get LockFeeFlag
        Get
            Return lLockFeeFlag
        End Get

        'Set LockFeeFlag
        Set(ByVal Value As Integer)
            ' Third logged flag; the check below reads the old value before it is replaced.
            If lLockFeeFlag <> Value Then
                '记录日志    2004/01/12
                If lLockFeeFlag <> 0 And lObjStatus <> 0 Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1078) & "(" & lLockFeeFlag.ToString & "->" & Value.ToString & ")"
                End If
                ' LockFeeDate and LockFeePersonNo are left for the caller to set through their own
                ' properties.
                lLockFeeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'LockFeeDate
    Public Property LockFeeDate() As System.DateTime
        'Get LockFeeDate
        Get
            Return dtLockFeeDate
        End Get

        'Set LockFeeDate
        Set(ByVal Value As System.DateTime)
            ' Lock-fee date accepts any differing DateTime, with no year check.
            If dtLockFeeDate <> Value Then
                dtLockFeeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'LockFeePersonNo
    Public Property LockFeePersonNo() As String
        'Get LockFeePersonNo
        Get
            Return strLockFeePersonNo
        End Get

        'Set LockFeePersonNo
        Set(ByVal Value As String)
            If strLockFeePersonNo <> Value Then
                strLockFeePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OP1No
    Public Property OP1No() As String
        'Get OP1No
        Get
            Return strOP1No
        End Get

        'Set OP1No
        Set(ByVal Value As String)
            ' Operator numbers compare as VB strings, so Nothing and "" count as the same value.
            If strOP1No <> Value Then
                strOP1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OP2No
    Public Property OP2No() As String
        'Get OP2No
        Get
            Return strOP2No
        End Get

        'Set OP2No
        Set(ByVal Value As String)
            If strOP2No <> Value Then
                strOP2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OP3No
    Public Property OP3No() As String
        'Get OP3No
        Get
            Return strOP3No
        End Get

        'Set OP3No
        Set(ByVal Value As String)
            If strOP3No <> Value Then
                strOP3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OP4No
    Public Property OP4No() As String
        'Get OP4No
        Get
            Return strOP4No
        End Get

        'Set OP4No
        Set(ByVal Value As String)
            If strOP4No <> Value Then
                strOP4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'OP5No
    Public Property OP5No() As String
        'Get OP5No
        Get
            Return strOP5No
        End Get

        'Set OP5No
        Set(ByVal Value As String)
            If strOP5No <> Value Then
                strOP5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'SubDepNo
    Public Property SubDepNo() As String
        'Get SubDepNo
        Get
            Return strSubDepNo
        End Get

        'Set SubDepNo
        Set(ByVal Value As String)
            ' Changes to the sub-department are marked but never logged, unlike DepartmentNo.
            If strSubDepNo <> Value Then
                strSubDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'SectionNo
    Public Property SectionNo() As String
        'Get SectionNo
        Get
            Return strSectionNo
        End Get

        'Set SectionNo
        Set(ByVal Value As String)
            ' Section number; plain compare-then-mark with no logging.
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MOut1ID
    Public Property MOut1ID() As Integer
        'Get MOut1ID
        Get
            Return lMOut1ID
        End Get

        'Set MOut1ID
        Set(ByVal Value As Integer)
            ' MOut1ID to MOut3ID each stand alone; none of their setters reads or changes the
            ' others.
            If lMOut1ID <> Value Then
                lMOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MOut2ID
    Public Property MOut2ID() As Integer
        'Get MOut2ID
        Get
            Return lMOut2ID
        End Get

        'Set MOut2ID
        Set(ByVal Value As Integer)
            If lMOut2ID <> Value Then
                lMOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'MOut3ID
    Public Property MOut3ID() As Integer
        'Get MOut3ID
        Get
            Return lMOut3ID
        End Get

        'Set MOut3ID
        Set(ByVal Value As Integer)
            ' Last of the three; like the others, a change marks the object and writes no log
            ' entry.
            If lMOut3ID <> Value Then
                lMOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

End Class
