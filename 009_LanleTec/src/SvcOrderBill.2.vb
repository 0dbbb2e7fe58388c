' Keeps one row of the SvcOrderBill table in memory as typed fields and moves it to and from the
' database through G_objService, which SetService fills with a connected service. LoadFromDB reads
' a row by OrderBillID through LoadDataFromDB. SaveToDB picks an insert or an update from the
' object status. Delete removes a row by key and then resets the fields. Every setter except
' OrderBillID's and ObjStatus's goes through ChangeObjStatus, which turns Loaded into Changed so
' that the next SaveToDB runs an update. ClearData sets the defaults and the Empty status that
' make SaveToDB insert, and CopyFromDB uses that Empty state to turn a stored row into an unsaved
' copy.
Option Explicit On
Option Strict On

''' <summary>
''' One instance mirrors one row, keyed by lOrderBillID. GetUpdateSQL writes every column from the
''' instance, so if two instances load the same key and both save, the row ends with the values of
''' whichever saved last.
''' </summary>
Public Class SvcOrderBill
    Inherits CalvoBex.SysBaseCargo
    ''' <summary>
    ''' Drives SaveToDB: Empty inserts, Changed updates, Loaded writes nothing, and New or any other
    ''' value fails. The constructor leaves it Empty through ClearData.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' No method here empties it. The paths that assign a fixed message replace earlier text. The
    ''' others append to what an earlier failure left behind, such as a load that finds no row,
    ''' which adds only ErrorToString text.
    ''' </summary>
    Dim strErrorMsg As String
    ''' <summary>
    ''' Key of the mirrored row, with -1 meaning none. LoadFromDB sets it after a successful read
    ''' and SaveToDB sets it from the insert result. It is the only value in GetUpdateSQL's Where
    ''' clause.
    ''' </summary>
    Dim lOrderBillID As Integer 'Private 
    ''' <summary>
    ''' Integer fields such as this one clear to -1 in ClearData, load through SB_MyVal and CInt,
    ''' and go into both SQL statements unquoted.
    ''' </summary>
    Dim lOrderCargoNameID As Integer 'Private 
    Dim lOrderCustomID As Integer 'Private 
    Dim lOrderCustomerID As Integer 'Private 
    Dim lOrderQuantityID As Integer 'Private 
    Dim lOrderSubQtyID As Integer 'Private 
    Dim lOrderProfitID As Integer 'Private 
    Dim lOrderShipperID As Integer 'Private 
    Dim lHBillID As Integer 'Private 
    Dim lOrderAirID As Integer 'Private 
    Dim lOrderSeaID As Integer 'Private 
    Dim lOrderPortID As Integer 'Private 
    Dim lTruckBillID As Integer 'Private 
    Dim lOrderDangerID As Integer 'Private 
    Dim lOrderStockID As Integer 'Private 
    Dim lOrderDisVslvoyageID As Integer 'Private 
    Dim lAirSeaType As Integer 'Private 
    Dim lImExType As Integer 'Private 
    Dim lWholePartType As Integer 'Private 
    Dim lMBLDeliveryType As Integer 'Private 
    ''' <summary>
    ''' String fields clear to "", load through SB_MyTrim, and go into SQL through
    ''' SB_FormatSQLString between single quotes.
    ''' </summary>
    Dim strOrderBillCode As String 'Private 
    Dim strSubOrderBillCode As String 'Private 
    Dim strDRCode As String 'Private 
    ''' <summary>
    ''' Date fields clear to 1900-01-01, load through DB_MyDate, and go into SQL as yyyy-MM-dd
    ''' HH:mm:ss text between single quotes.
    ''' </summary>
    Dim dtMakingDate As Date 'Private 
    Dim strMakingPersonNo As String 'Private 
    Dim dtLatestDate As Date 'Private 
    Dim strLatestPersonNo As String 'Private 
    Dim lTransModeType As Integer 'Private 
    Dim lMstPayModeType As Integer 'Private 
    Dim lSubPayModeType As Integer 'Private 
    Dim strAgentNo As String 'Private 
    Dim strOpNo As String 'Private 
    Dim strSalesNo As String 'Private 
    Dim strVessleName As String 'Private 
    Dim strVoyage As String 'Private 
    Dim dtShippingDate As Date 'Private 
    Dim dtArriveDate As Date 'Private 
    Dim strLinerNo As String 'Private 
    Dim strCarrierNo As String 'Private 
    Dim strOrderAgentNo As String 'Private 
    Dim lStatusOrderBillType As Integer 'Private 
    Dim strDepartmentNo As String 'Private 
    Dim strOrderBillNote As String 'Private 
    Dim strMBLNote As String 'Private 
    Dim lMBLCloseFlag As Integer 'Private 
    Dim dtMBLCloseDate As Date 'Private 
    Dim strMBLClosePersonNo As String 'Private 
    Dim lOverFlag As Integer 'Private 
    Dim dtOverDate As Date 'Private 
    Dim strOverPersonNo As String 'Private 
    Dim strClassNo As String 'Private 
    Dim strAirCarrierCode As String 'Private 
    Dim strVessleNameC As String 'Private 
    Dim lOBLInnerType As Integer 'Private 
    Dim lOrderOperateID As Integer 'Private 
    Dim strVessleNo As String 'Private 
    Dim strVessleCode As String 'Private 
    Dim dtPortOverDate As Date 'Private 
    Dim lOperateType As Integer 'Private 
    Dim lOperateResult As Integer 'Private 
    Dim lOrderVslvoyageID As Integer 'Private 
    Dim strOverCode As String 'Private 
    Dim dtTrcRealETADate As Date 'Private 
    Dim dtTrcIssueNotiDate As Date 'Private 
    Dim dtTrcDeVanDate As Date 'Private 
    Dim strTrcMBadNote As String 'Private 
    Dim lTrcHEDIFlag As Integer 'Private 
    Dim strMstPayModeName As String 'Private 
    Dim lWebMBLFlag As Integer 'Private 
    Dim dtWebMBLDate As Date 'Private 
    Dim strWebMBLPersonNo As String 'Private 
    Dim dtTrcATDDate As Date 'Private 
    Dim lLockFeeFlag As Integer 'Private 
    Dim dtLockFeeDate As Date 'Private 
    Dim strLockFeePersonNo As String 'Private 
    Dim strOP1No As String 'Private 
    Dim strOP2No As String 'Private 
    Dim strOP3No As String 'Private 
    Dim strOP4No As String 'Private 
    Dim strOP5No As String 'Private 
    Dim strSubDepNo As String 'Private 
    Dim strSectionNo As String 'Private 
    Dim lMOut1ID As Integer 'Private 
    Dim lMOut2ID As Integer 'Private 
    Dim lMOut3ID As Integer 'Private 
    Dim lVANType As Integer 'Private 
    Dim dtPreETADate As Date 'Private 
    Dim lMTransFlag As Integer 'Private 
    Dim dtMTransDate As Date 'Private 
    Dim strMBarCode As String 'Private 
    Dim strBLCode As String 'Private 
    Dim strHBLNote As String 'Private 
    Dim lHBLType As Integer 'Private 
    Dim dtSignDate As Date 'Private 
    Dim strSignPersonNo As String 'Private 
    Dim dtCutOffDate As Date 'Private 
    Dim dtCloseDate As Date 'Private 
    Dim dtPortOffDate As Date 'Private 
    Dim strUserDefined1 As String 'Private 
    Dim strUserDefined2 As String 'Private 
    Dim strUserDefined3 As String 'Private 
    Dim strUserDefined4 As String 'Private 
    ''' <summary>
    ''' The two Decimal fields clear to 0 and load through CDec, so their fractional parts survive a
    ''' load.
    ''' </summary>
    Dim cUserDefined5 As Decimal 'Private 
    Dim cUserDefined6 As Decimal 'Private 
    Dim dtUserDefined7 As Date 'Private 
    Dim dtUserDefined8 As Date 'Private 
    Dim lOrderCusQtyID As Integer 'Private 
    ''' <summary>
    ''' Handled like any other column: nothing in this class increments it or compares it before an
    ''' update.
    ''' </summary>
    Dim lEditTimeStamp As Integer 'Private

    ''' <summary>
    ''' Runs ClearData through SetDefaultNew, so a new object is Empty with key -1 and SaveToDB
    ''' inserts it unless it is loaded first.
    ''' </summary>
    Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when it reports a live connection; on False, G_objService keeps
    ''' whatever it held before. LoadFromDB, SaveToDB, Delete and LoadDataFromDB all call through
    ''' G_objService, so they rely on it being set first.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc '发生代表处，方便操作
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter skips ChangeObjStatus, so a caller can force any state. Loaded makes SaveToDB
    ''' write nothing, Changed forces an update of the current key's row, and Empty forces an
    ''' insert.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns Nothing until some failure has written a message, because no code here gives
    ''' strErrorMsg a starting value.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one neither compares nor calls ChangeObjStatus, so changing
    ''' the key leaves the status alone. Setting it and then calling LoadFromDB() with no argument
    ''' loads that key. Setting it on a Changed object sends the next update to that row.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            lOrderBillID = Value
        End Set
    End Property
    ''' <summary>
    ''' This setter and all the later ones share one pattern: assigning the stored value does
    ''' nothing, and a new value calls ChangeObjStatus. On a Loaded object, setting 5 over 5 keeps
    ''' it Loaded and SaveToDB writes nothing; setting 6 turns it Changed and SaveToDB runs the
    ''' update.
    ''' </summary>
    Public Property OrderCargoNameID() As Integer
        Get
            OrderCargoNameID = lOrderCargoNameID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCargoNameID <> (Value) Then
                lOrderCargoNameID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A stored value outside Integer range makes CInt raise inside LoadDataFromDB, which ends that
    ''' load with False and leaves the object cleared.
    ''' </summary>
    Public Property OrderCustomID() As Integer
        Get
            OrderCustomID = lOrderCustomID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomID <> (Value) Then
                lOrderCustomID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' On an Empty object, as after New or ClearData, the status stays Empty when this is set, so
    ''' the value goes out with the insert rather than an update.
    ''' </summary>
    Public Property OrderCustomerID() As Integer
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCustomerID <> (Value) Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An object saved without setting this inserts -1 into column OrderQuantityID, not Null,
    ''' because ClearData put -1 here.
    ''' </summary>
    Public Property OrderQuantityID() As Integer
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            If lOrderQuantityID <> (Value) Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' If SB_MyVal hands back a fractional number, CInt rounds to the nearest Integer with halves
    ''' going to the even neighbour, so 2.5 loads as 2 and 3.5 as 4.
    ''' </summary>
    Public Property OrderSubQtyID() As Integer
        Get
            OrderSubQtyID = lOrderSubQtyID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSubQtyID <> (Value) Then
                lOrderSubQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Once the object is Changed, more assignments keep it Changed. SaveToDB then rewrites every
    ''' column in one update, not only the ones that were set.
    ''' </summary>
    Public Property OrderProfitID() As Integer
        Get
            OrderProfitID = lOrderProfitID
        End Get
        Set(ByVal Value As Integer)
            If lOrderProfitID <> (Value) Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written bare into both statements; a cleared value appears as OrderShipperID =-1 in the
    ''' update text.
    ''' </summary>
    Public Property OrderShipperID() As Integer
        Get
            OrderShipperID = lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            If lOrderShipperID <> (Value) Then
                lOrderShipperID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' If the status was set to New through ObjStatus, a change here does not move it to Changed,
    ''' and SaveToDB then rejects the object with its status error.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> (Value) Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the number is kept. No method here reads another table by it, so changing it has no
    ''' effect beyond its own column at the next save.
    ''' </summary>
    Public Property OrderAirID() As Integer
        Get
            OrderAirID = lOrderAirID
        End Get
        Set(ByVal Value As Integer)
            If lOrderAirID <> (Value) Then
                lOrderAirID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Assigning back the value that LoadFromDB read leaves a Loaded object Loaded, because the
    ''' setter compares before it marks a change.
    ''' </summary>
    Public Property OrderSeaID() As Integer
        Get
            OrderSeaID = lOrderSeaID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSeaID <> (Value) Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changing this value and then changing it back still leaves the object Changed, because
    ''' ChangeObjStatus has no path back to Loaded. SaveToDB then runs an update that rewrites the
    ''' same values.
    ''' </summary>
    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> (Value) Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB never writes this column on its own; it always goes out as part of the full-row
    ''' insert or update.
    ''' </summary>
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> (Value) Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' If a caller forced the status to Loaded through ObjStatus, the first differing assignment
    ''' here still moves it to Changed.
    ''' </summary>
    Public Property OrderDangerID() As Integer
        Get
            OrderDangerID = lOrderDangerID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDangerID <> (Value) Then
                lOrderDangerID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ClearData resets this to -1 together with the key, so after a failed LoadFromDB or a
    ''' successful Delete it reads -1, not the old row's value.
    ''' </summary>
    Public Property OrderStockID() As Integer
        Get
            OrderStockID = lOrderStockID
        End Get
        Set(ByVal Value As Integer)
            If lOrderStockID <> (Value) Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from OrderVslvoyageID further down; each has its own column and setter, and both
    ''' clear to -1.
    ''' </summary>
    Public Property OrderDisVslvoyageID() As Integer
        Get
            OrderDisVslvoyageID = lOrderDisVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> (Value) Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Nothing in this class checks the range of this code, so any Integer the caller sets reaches
    ''' the database as given.
    ''' </summary>
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> (Value) Then
                lAirSeaType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After CopyFromDB the copy keeps the source row's value here until a caller sets a new one;
    ''' the copy is still inserted as a new row.
    ''' </summary>
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> (Value) Then
                lImExType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Values set here survive a failed SaveToDB, because the error path only adds to ErrorMessage
    ''' and keeps the fields and status, so the same save can be retried.
    ''' </summary>
    Public Property WholePartType() As Integer
        Get
            WholePartType = lWholePartType
        End Get
        Set(ByVal Value As Integer)
            If lWholePartType <> (Value) Then
                lWholePartType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Closes the first block of unquoted Integer values in GetInsertSQL, with OrderBillCode's
    ''' quoted value next. The column list and the value list have to keep that same order.
    ''' </summary>
    Public Property MBLDeliveryType() As Integer
        Get
            MBLDeliveryType = lMBLDeliveryType
        End Get
        Set(ByVal Value As Integer)
            If lMBLDeliveryType <> (Value) Then
                lMBLDeliveryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' String setters compare with &lt;&gt;, which in VB treats Nothing and "" as equal. Assigning
    ''' Nothing over an empty code therefore keeps the status, and the field stays "".
    ''' </summary>
    Public Property OrderBillCode() As String
        Get
            OrderBillCode = strOrderBillCode
        End Get
        Set(ByVal Value As String)
            If strOrderBillCode <> (Value) Then
                strOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the text as given; only values read back by LoadDataFromDB go through
    ''' SB_MyTrim.
    ''' </summary>
    Public Property SubOrderBillCode() As String
        Get
            SubOrderBillCode = strSubOrderBillCode
        End Get
        Set(ByVal Value As String)
            If strSubOrderBillCode <> (Value) Then
                strSubOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After ClearData this is "", and GetInsertSQL still emits a quoted value for it, never a bare
    ''' Null.
    ''' </summary>
    Public Property DRCode() As String
        Get
            DRCode = strDRCode
        End Get
        Set(ByVal Value As String)
            If strDRCode <> (Value) Then
                strDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved through Format with yyyy-MM-dd HH:mm:ss, so fractions of a second are dropped on the
    ''' way out. A cleared value goes out as '1900-01-01 00:00:00'.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> (Value) Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No code here fills this in on insert. Whatever the caller set, or "" after ClearData, is
    ''' what GetInsertSQL writes.
    ''' </summary>
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> (Value) Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB does not stamp this date. An update writes the value held here, so it stays at its
    ''' loaded value unless a caller sets it before saving.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> (Value) Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this alone on a Loaded object turns the status to Changed and causes a full-row
    ''' update at the next SaveToDB.
    ''' </summary>
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> (Value) Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' In the insert, this value sits right after LatestPersonNo's quoted text, matching its place
    ''' in the column list.
    ''' </summary>
    Public Property TransModeType() As Integer
        Get
            TransModeType = lTransModeType
        End Get
        Set(ByVal Value As Integer)
            If lTransModeType <> (Value) Then
                lTransModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Independent of MstPayModeName further down: setting one does not touch the other, and each
    ''' is saved to its own column.
    ''' </summary>
    Public Property MstPayModeType() As Integer
        Get
            MstPayModeType = lMstPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lMstPayModeType <> (Value) Then
                lMstPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The change check compares whole numbers, so moving between 0 and -1 marks a change like any
    ''' other difference.
    ''' </summary>
    Public Property SubPayModeType() As Integer
        Get
            SubPayModeType = lSubPayModeType
        End Get
        Set(ByVal Value As Integer)
            If lSubPayModeType <> (Value) Then
                lSubPayModeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from OrderAgentNo further down; both are strings with their own columns, and both
    ''' clear to "".
    ''' </summary>
    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> (Value) Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from the five numbered OP1No to OP5No strings below, each of which goes to its own
    ''' column.
    ''' </summary>
    Public Property OpNo() As String
        Get
            OpNo = strOpNo
        End Get
        Set(ByVal Value As String)
            If strOpNo <> (Value) Then
                strOpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No length is checked here, so the string reaches SB_FormatSQLString exactly as the caller
    ''' set it.
    ''' </summary>
    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> (Value) Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The column name VessleName appears as text in LoadDataFromDB, GetUpdateSQL and GetInsertSQL,
    ''' so all three have to change together if the column does.
    ''' </summary>
    Public Property VessleName() As String
        Get
            VessleName = strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> (Value) Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved in the same statement as VessleName, so the pair is written together even when only
    ''' one of them changed.
    ''' </summary>
    Public Property Voyage() As String
        Get
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> (Value) Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Date &lt;&gt; check includes the time of day, so moving only the hour on a Loaded object
    ''' still marks it Changed.
    ''' </summary>
    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> (Value) Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No order against ShippingDate is checked; either date may hold any value, including the
    ''' cleared 1900-01-01.
    ''' </summary>
    Public Property ArriveDate() As Date
        Get
            ArriveDate = dtArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtArriveDate <> (Value) Then
                dtArriveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Its text goes into the SQL between quotes after SB_FormatSQLString, in both the update and
    ''' the insert.
    ''' </summary>
    Public Property LinerNo() As String
        Get
            LinerNo = strLinerNo
        End Get
        Set(ByVal Value As String)
            If strLinerNo <> (Value) Then
                strLinerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from AirCarrierCode further down; they use different columns and setters.
    ''' </summary>
    Public Property CarrierNo() As String
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> (Value) Then
                strCarrierNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded through SB_MyTrim and, like the other codes, cleared to "" rather than Nothing.
    ''' </summary>
    Public Property OrderAgentNo() As String
        Get
            OrderAgentNo = strOrderAgentNo
        End Get
        Set(ByVal Value As String)
            If strOrderAgentNo <> (Value) Then
                strOrderAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved as a plain Integer column. It has no link to ObjStatus, which tracks the object's save
    ''' state rather than any stored value.
    ''' </summary>
    Public Property StatusOrderBillType() As Integer
        Get
            StatusOrderBillType = lStatusOrderBillType
        End Get
        Set(ByVal Value As Integer)
            If lStatusOrderBillType <> (Value) Then
                lStatusOrderBillType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from SubDepNo and SectionNo further down, each with its own column.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> (Value) Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The text is placed directly into the SQL string after SB_FormatSQLString, between single
    ''' quotes.
    ''' </summary>
    Public Property OrderBillNote() As String
        Get
            OrderBillNote = strOrderBillNote
        End Get
        Set(ByVal Value As String)
            If strOrderBillNote <> (Value) Then
                strOrderBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Handled like OrderBillNote: compared before it is stored, and written whole in every update.
    ''' </summary>
    Public Property MBLNote() As String
        Get
            MBLNote = strMBLNote
        End Get
        Set(ByVal Value As String)
            If strMBLNote <> (Value) Then
                strMBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of MBLCloseDate and MBLClosePersonNo; no code here fills those two when
    ''' this flag changes.
    ''' </summary>
    Public Property MBLCloseFlag() As Integer
        Get
            MBLCloseFlag = lMBLCloseFlag
        End Get
        Set(ByVal Value As Integer)
            If lMBLCloseFlag <> (Value) Then
                lMBLCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to 1900-01-01, and SaveToDB writes that date whenever the caller has not set
    ''' another.
    ''' </summary>
    Public Property MBLCloseDate() As Date
        Get
            MBLCloseDate = dtMBLCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtMBLCloseDate <> (Value) Then
                dtMBLCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set only by the caller or by a load; closing the flag above does not record a person here.
    ''' </summary>
    Public Property MBLClosePersonNo() As String
        Get
            MBLClosePersonNo = strMBLClosePersonNo
        End Get
        Set(ByVal Value As String)
            If strMBLClosePersonNo <> (Value) Then
                strMBLClosePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of OverDate and OverPersonNo; no code here links the three.
    ''' </summary>
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> (Value) Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written with the same yyyy-MM-dd HH:mm:ss format as every other date, so only whole seconds
    ''' are kept.
    ''' </summary>
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> (Value) Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A string like the other person numbers, cleared to "" and never filled in by SaveToDB.
    ''' </summary>
    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> (Value) Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Its value loads and saves under the column name ClassNo; nothing else in the class reads it.
    ''' </summary>
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> (Value) Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Separate from CarrierNo; an empty value here is still written as a quoted value.
    ''' </summary>
    Public Property AirCarrierCode() As String
        Get
            AirCarrierCode = strAirCarrierCode
        End Get
        Set(ByVal Value As String)
            If strAirCarrierCode <> (Value) Then
                strAirCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A different column from VessleName, with its own setter and its own entries in both SQL
    ''' builders.
    ''' </summary>
    Public Property VessleNameC() As String
        Get
            VessleNameC = strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> (Value) Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer code cleared to -1; any value set here is saved without a range check.
    ''' </summary>
    Public Property OBLInnerType() As Integer
        Get
            OBLInnerType = lOBLInnerType
        End Get
        Set(ByVal Value As Integer)
            If lOBLInnerType <> (Value) Then
                lOBLInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Only the number is kept; changing it on a Loaded object marks the whole row for update.
    ''' </summary>
    Public Property OrderOperateID() As Integer
        Get
            OrderOperateID = lOrderOperateID
        End Get
        Set(ByVal Value As Integer)
            If lOrderOperateID <> (Value) Then
                lOrderOperateID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from VessleCode and VessleName; each vessel text has its own column.
    ''' </summary>
    Public Property VessleNo() As String
        Get
            VessleNo = strVessleNo
        End Get
        Set(ByVal Value As String)
            If strVessleNo <> (Value) Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Compared with &lt;&gt; before it is stored, so assigning the loaded value again does not
    ''' mark a change.
    ''' </summary>
    Public Property VessleCode() As String
        Get
            VessleCode = strVessleCode
        End Get
        Set(ByVal Value As String)
            If strVessleCode <> (Value) Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The Date comparison in the setter means any change in day or time, down to the tick, counts
    ''' as a change.
    ''' </summary>
    Public Property PortOverDate() As Date
        Get
            PortOverDate = dtPortOverDate
        End Get
        Set(ByVal Value As Date)
            If dtPortOverDate <> (Value) Then
                dtPortOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of OperateResult; neither value is checked against the other.
    ''' </summary>
    Public Property OperateType() As Integer
        Get
            OperateType = lOperateType
        End Get
        Set(ByVal Value As Integer)
            If lOperateType <> (Value) Then
                lOperateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer cleared to -1 and saved as given.
    ''' </summary>
    Public Property OperateResult() As Integer
        Get
            OperateResult = lOperateResult
        End Get
        Set(ByVal Value As Integer)
            If lOperateResult <> (Value) Then
                lOperateResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from OrderDisVslvoyageID, which appears earlier in both SQL builders.
    ''' </summary>
    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> (Value) Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded through SB_MyTrim and saved between quotes, like the other codes.
    ''' </summary>
    Public Property OverCode() As String
        Get
            OverCode = strOverCode
        End Get
        Set(ByVal Value As String)
            If strOverCode <> (Value) Then
                strOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to 1900-01-01 like the other Trc dates, and written with the rest of the row on each
    ''' save.
    ''' </summary>
    Public Property TrcRealETADate() As Date
        Get
            TrcRealETADate = dtTrcRealETADate
        End Get
        Set(ByVal Value As Date)
            If dtTrcRealETADate <> (Value) Then
                dtTrcRealETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A separate date column; no code here relates it to the other Trc dates.
    ''' </summary>
    Public Property TrcIssueNotiDate() As Date
        Get
            TrcIssueNotiDate = dtTrcIssueNotiDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcIssueNotiDate <> (Value) Then
                dtTrcIssueNotiDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set only by the caller or a load; SaveToDB writes whatever is held.
    ''' </summary>
    Public Property TrcDeVanDate() As Date
        Get
            TrcDeVanDate = dtTrcDeVanDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcDeVanDate <> (Value) Then
                dtTrcDeVanDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Free text placed between quotes after SB_FormatSQLString.
    ''' </summary>
    Public Property TrcMBadNote() As String
        Get
            TrcMBadNote = strTrcMBadNote
        End Get
        Set(ByVal Value As String)
            If strTrcMBadNote <> (Value) Then
                strTrcMBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer flag cleared to -1; nothing in this class reads it apart from the load and save
    ''' code.
    ''' </summary>
    Public Property TrcHEDIFlag() As Integer
        Get
            TrcHEDIFlag = lTrcHEDIFlag
        End Get
        Set(ByVal Value As Integer)
            If lTrcHEDIFlag <> (Value) Then
                lTrcHEDIFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved to its own text column; it is not derived from MstPayModeType.
    ''' </summary>
    Public Property MstPayModeName() As String
        Get
            MstPayModeName = strMstPayModeName
        End Get
        Set(ByVal Value As String)
            If strMstPayModeName <> (Value) Then
                strMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of WebMBLDate and WebMBLPersonNo, which this class never fills in when the
    ''' flag changes.
    ''' </summary>
    Public Property WebMBLFlag() As Integer
        Get
            WebMBLFlag = lWebMBLFlag
        End Get
        Set(ByVal Value As Integer)
            If lWebMBLFlag <> (Value) Then
                lWebMBLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to 1900-01-01 and saved with seconds precision.
    ''' </summary>
    Public Property WebMBLDate() As Date
        Get
            WebMBLDate = dtWebMBLDate
        End Get
        Set(ByVal Value As Date)
            If dtWebMBLDate <> (Value) Then
                dtWebMBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to "" and written as a quoted value even when empty.
    ''' </summary>
    Public Property WebMBLPersonNo() As String
        Get
            WebMBLPersonNo = strWebMBLPersonNo
        End Get
        Set(ByVal Value As String)
            If strWebMBLPersonNo <> (Value) Then
                strWebMBLPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Another Date column, compared in the setter to the tick before the status changes.
    ''' </summary>
    Public Property TrcATDDate() As Date
        Get
            TrcATDDate = dtTrcATDDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcATDDate <> (Value) Then
                dtTrcATDDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' No method here reads this flag, so SaveToDB writes the row whether it holds 0, 1 or -1.
    ''' </summary>
    Public Property LockFeeFlag() As Integer
        Get
            LockFeeFlag = lLockFeeFlag
        End Get
        Set(ByVal Value As Integer)
            If lLockFeeFlag <> (Value) Then
                lLockFeeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of the flag above; the class records no date when the flag changes.
    ''' </summary>
    Public Property LockFeeDate() As Date
        Get
            LockFeeDate = dtLockFeeDate
        End Get
        Set(ByVal Value As Date)
            If dtLockFeeDate <> (Value) Then
                dtLockFeeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept as the caller set it; only loaded text passes through SB_MyTrim.
    ''' </summary>
    Public Property LockFeePersonNo() As String
        Get
            LockFeePersonNo = strLockFeePersonNo
        End Get
        Set(ByVal Value As String)
            If strLockFeePersonNo <> (Value) Then
                strLockFeePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The first of five numbered OP strings, each in its own column, in the same order in both SQL
    ''' builders.
    ''' </summary>
    Public Property OP1No() As String
        Get
            OP1No = strOP1No
        End Get
        Set(ByVal Value As String)
            If strOP1No <> (Value) Then
                strOP1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as OP1No: compared before storing, and cleared to "".
    ''' </summary>
    Public Property OP2No() As String
        Get
            OP2No = strOP2No
        End Get
        Set(ByVal Value As String)
            If strOP2No <> (Value) Then
                strOP2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as OP1No, in the third of the five OP columns.
    ''' </summary>
    Public Property OP3No() As String
        Get
            OP3No = strOP3No
        End Get
        Set(ByVal Value As String)
            If strOP3No <> (Value) Then
                strOP3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as OP1No, in the fourth OP column.
    ''' </summary>
    Public Property OP4No() As String
        Get
            OP4No = strOP4No
        End Get
        Set(ByVal Value As String)
            If strOP4No <> (Value) Then
                strOP4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The last OP string; in GetInsertSQL, SubDepNo comes right after it.
    ''' </summary>
    Public Property OP5No() As String
        Get
            OP5No = strOP5No
        End Get
        Set(ByVal Value As String)
            If strOP5No <> (Value) Then
                strOP5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Kept apart from DepartmentNo and SectionNo, with its own column.
    ''' </summary>
    Public Property SubDepNo() As String
        Get
            SubDepNo = strSubDepNo
        End Get
        Set(ByVal Value As String)
            If strSubDepNo <> (Value) Then
                strSubDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Closes the run of quoted strings in the insert before the three MOut Integers.
    ''' </summary>
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> (Value) Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The first of three numbered MOut Integers, each cleared to -1 and written bare.
    ''' </summary>
    Public Property MOut1ID() As Integer
        Get
            MOut1ID = lMOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lMOut1ID <> (Value) Then
                lMOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as MOut1ID, in its own column.
    ''' </summary>
    Public Property MOut2ID() As Integer
        Get
            MOut2ID = lMOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lMOut2ID <> (Value) Then
                lMOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as MOut1ID; VANType follows it in both SQL builders.
    ''' </summary>
    Public Property MOut3ID() As Integer
        Get
            MOut3ID = lMOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lMOut3ID <> (Value) Then
                lMOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer code saved as given, with -1 after ClearData.
    ''' </summary>
    Public Property VANType() As Integer
        Get
            VANType = lVANType
        End Get
        Set(ByVal Value As Integer)
            If lVANType <> (Value) Then
                lVANType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A Date cleared to 1900-01-01; no ordering against the other ETA dates is checked.
    ''' </summary>
    Public Property PreETADate() As Date
        Get
            PreETADate = dtPreETADate
        End Get
        Set(ByVal Value As Date)
            If dtPreETADate <> (Value) Then
                dtPreETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of MTransDate; the class does not stamp the date when this changes.
    ''' </summary>
    Public Property MTransFlag() As Integer
        Get
            MTransFlag = lMTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lMTransFlag <> (Value) Then
                lMTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved with whole-second precision through the shared date format.
    ''' </summary>
    Public Property MTransDate() As Date
        Get
            MTransDate = dtMTransDate
        End Get
        Set(ByVal Value As Date)
            If dtMTransDate <> (Value) Then
                dtMTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A string column loaded through SB_MyTrim and written between quotes.
    ''' </summary>
    Public Property MBarCode() As String
        Get
            MBarCode = strMBarCode
        End Get
        Set(ByVal Value As String)
            If strMBarCode <> (Value) Then
                strMBarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A separate column from OrderBillCode and SubOrderBillCode, each with its own setter.
    ''' </summary>
    Public Property BLCode() As String
        Get
            BLCode = strBLCode
        End Get
        Set(ByVal Value As String)
            If strBLCode <> (Value) Then
                strBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Free text written between quotes after SB_FormatSQLString.
    ''' </summary>
    Public Property HBLNote() As String
        Get
            HBLNote = strHBLNote
        End Get
        Set(ByVal Value As String)
            If strHBLNote <> (Value) Then
                strHBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Saved to column HBLType. The setter accepts any Integer, whatever codes are noted beside its
    ''' load line in LoadDataFromDB.
    ''' </summary>
    Public Property HBLType() As Integer
        Get
            HBLType = lHBLType
        End Get
        Set(ByVal Value As Integer)
            If lHBLType <> (Value) Then
                lHBLType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set independently of SignPersonNo; neither is filled in automatically.
    ''' </summary>
    Public Property SignDate() As Date
        Get
            SignDate = dtSignDate
        End Get
        Set(ByVal Value As Date)
            If dtSignDate <> (Value) Then
                dtSignDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to "" and saved as a quoted value.
    ''' </summary>
    Public Property SignPersonNo() As String
        Get
            SignPersonNo = strSignPersonNo
        End Get
        Set(ByVal Value As String)
            If strSignPersonNo <> (Value) Then
                strSignPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Cleared to 1900-01-01 like the other dates; no order against CloseDate or PortOffDate is
    ''' checked.
    ''' </summary>
    Public Property CutOffDate() As Date
        Get
            CutOffDate = dtCutOffDate
        End Get
        Set(ByVal Value As Date)
            If dtCutOffDate <> (Value) Then
                dtCutOffDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Written with the shared yyyy-MM-dd HH:mm:ss format in both statements.
    ''' </summary>
    Public Property CloseDate() As Date
        Get
            CloseDate = dtCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtCloseDate <> (Value) Then
                dtCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The last fixed date before the user-defined columns in both SQL builders.
    ''' </summary>
    Public Property PortOffDate() As Date
        Get
            PortOffDate = dtPortOffDate
        End Get
        Set(ByVal Value As Date)
            If dtPortOffDate <> (Value) Then
                dtPortOffDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The first of four free string columns, each cleared to "" and saved between quotes.
    ''' </summary>
    Public Property UserDefined1() As String
        Get
            UserDefined1 = strUserDefined1
        End Get
        Set(ByVal Value As String)
            If strUserDefined1 <> (Value) Then
                strUserDefined1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as UserDefined1, in its own column.
    ''' </summary>
    Public Property UserDefined2() As String
        Get
            UserDefined2 = strUserDefined2
        End Get
        Set(ByVal Value As String)
            If strUserDefined2 <> (Value) Then
                strUserDefined2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as UserDefined1.
    ''' </summary>
    Public Property UserDefined3() As String
        Get
            UserDefined3 = strUserDefined3
        End Get
        Set(ByVal Value As String)
            If strUserDefined3 <> (Value) Then
                strUserDefined3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The last free string; the two Decimal columns come next.
    ''' </summary>
    Public Property UserDefined4() As String
        Get
            UserDefined4 = strUserDefined4
        End Get
        Set(ByVal Value As String)
            If strUserDefined4 <> (Value) Then
                strUserDefined4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A Decimal. ClearData assigns Nothing here, which gives 0, so a cleared object writes 0
    ''' rather than the -1 used for Integer fields.
    ''' </summary>
    Public Property UserDefined5() As Decimal
        Get
            UserDefined5 = cUserDefined5
        End Get
        Set(ByVal Value As Decimal)
            If cUserDefined5 <> (Value) Then
                cUserDefined5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded with CDec rather than CInt, so fractional values survive the load, unlike the Integer
    ''' columns.
    ''' </summary>
    Public Property UserDefined6() As Decimal
        Get
            UserDefined6 = cUserDefined6
        End Get
        Set(ByVal Value As Decimal)
            If cUserDefined6 <> (Value) Then
                cUserDefined6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A free Date column, cleared to 1900-01-01 and saved with whole-second precision.
    ''' </summary>
    Public Property UserDefined7() As Date
        Get
            UserDefined7 = dtUserDefined7
        End Get
        Set(ByVal Value As Date)
            If dtUserDefined7 <> (Value) Then
                dtUserDefined7 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same handling as UserDefined7.
    ''' </summary>
    Public Property UserDefined8() As Date
        Get
            UserDefined8 = dtUserDefined8
        End Get
        Set(ByVal Value As Date)
            If dtUserDefined8 <> (Value) Then
                dtUserDefined8 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An Integer cleared to -1; in both SQL builders it comes right before EditTimeStamp.
    ''' </summary>
    Public Property OrderCusQtyID() As Integer
        Get
            OrderCusQtyID = lOrderCusQtyID
        End Get
        Set(ByVal Value As Integer)
            If lOrderCusQtyID <> (Value) Then
                lOrderCusQtyID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Changes only when a caller sets it or a load reads it. Neither SaveToDB nor GetUpdateSQL
    ''' bumps it or puts it in the Where clause.
    ''' </summary>
    Public Property EditTimeStamp() As Integer
        Get
            EditTimeStamp = lEditTimeStamp
        End Get
        Set(ByVal Value As Integer)
            If lEditTimeStamp <> (Value) Then
                lEditTimeStamp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Picks the key, checks the connection, lets LoadDataFromDB fill the fields, then records the
    ''' key and marks the object Loaded. With no argument, the current OrderBillID is used. Any
    ''' failure past the key check, a missing row included, runs ClearData. For example,
    ''' LoadFromDB(42) with no row 42 returns False and leaves the object Empty with key -1.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lOrderBillID
        ' A key still below 0 returns at once, leaving fields, status and ErrorMessage as they
        ' were. A key of 0 passes and does query the database.
        If lKey < 0 Then LoadFromDB = False : Exit Function
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB leaves the key field alone, so the key is stored here, only after
                ' the read has succeeded.
                lOrderBillID = lKey
                LoadFromDB = True
            Else
                ' A False from LoadDataFromDB, whether from an empty result or an error it caught,
                ' takes the same cleanup path.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only on success. Setting the field directly keeps ChangeObjStatus out of it, so
        ' the status becomes Loaded whatever it was before, Changed included.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
        Exit Function
' ClearData also wipes any values that a failed LoadDataFromDB managed to copy before it stopped,
' so no half-loaded row stays in the object.
L1: ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns this object into an unsaved copy of a stored row: the fields hold the row's values,
    ''' the key is -1 and the status is Empty, so the next SaveToDB inserts a new row with a new
    ''' key. For example, with row 42 Loaded, CopyFromDB() and then SaveToDB() leave row 42
    ''' untouched, and the object ends up holding the new row's key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bOK As Boolean
        ' Same key choice as LoadFromDB: a missing argument means the current key, and a key still
        ' below 0 returns False without touching anything.
        bOK = (lKey < 0)
        If bOK Then lKey = lOrderBillID
        bOK = (lKey < 0)
        If bOK Then Return False
        ' The first = assigns and the rest compares. And binds looser than =, so bOK is true only
        ' when lKey equals the current id and the object is Loaded. In that case the fields in
        ' memory already match the stored row, so the copy is made without a database read: as on
        ' the reload path, lOrderBillID drops to -1 and the status switches to Empty.
        bOK = lKey = lOrderBillID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
        If bOK Then
            lOrderBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
            Return True
        End If
        ' Any other case reads from the database first. For a Changed object with the same key,
        ' this throws away the unsaved edits. On failure, LoadFromDB has already cleared the
        ' object, so it returns False empty.
        bOK = LoadFromDB(lKey)
        If bOK Then
            lOrderBillID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Chooses the statement from lObjStatus and, on success, leaves the object Loaded so that a
    ''' second call writes nothing. Empty runs GetInsertSQL and keeps the returned key, Changed runs
    ''' GetUpdateSQL for the current key, and Loaded returns True at once.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
                    strSQL = GetInsertSQL()
                    ' The key is overwritten with whatever comes back, even when it is not
                    ' positive. The status stays Empty in that case, so another SaveToDB tries the
                    ' insert again.
                    lOrderBillID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as a successful insert; 0 and negative values
                    ' take the error path.
                    If lOrderBillID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
                    strSQL = GetUpdateSQL()
                    ' The update targets the row by lOrderBillID alone, and success here rests
                    ' only on the Boolean that DB_ExecUpdateSQL returns.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                    SaveToDB = True
                ' New falls here. ChangeObjStatus never moves an object out of New, so it stays
                ' rejected until ObjStatus, ClearData or a load sets another status.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Exit Function
' No ClearData here, unlike LoadFromDB's failure path, so the caller's edits and the status stay
' in the object for a retry.
L1: strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    ''' <summary>
    ''' Deletes the row for the given key, or for the current key when none is passed, after
    ''' checking that the row exists. On success it runs ClearData on this object whatever key was
    ''' deleted. For example, an object holding row 42 that calls Delete(7) removes row 7 and ends
    ''' Empty with key -1.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        If lKey < 0 Then lKey = lOrderBillID
        ' Unlike LoadFromDB, a negative key here sets a message before returning False.
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        ' The row is read before it is deleted, so a key with no row fails here with a message
        ' instead of running a delete that removes nothing. The read goes into a copy of this
        ' object, so its own fields, key and status are not changed by it.
        If CType(Me.MemberwiseClone(), SvcOrderBill).LoadDataFromDB(lKey) = False Then Delete = False : strErrorMsg = "LoadDataFromDB错误!" : Exit Function
        If G_objService.DB_IsConnect Then
            ' The key is an Integer, so the concatenated Where clause holds only digits and an
            ' optional minus sign.
            strSQL = "Delete From SvcOrderBill Where OrderBillID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status drops to Empty here, and ClearData below sets it again along with
                ' every field.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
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

        ' Runs only after a successful delete; both failure branches jump past it to L1.
        ClearData()
        Exit Function
' On a failed delete the object keeps its own values, and its status is unchanged.
L1: strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function
    ''' <summary>
    ''' Selects the row by key and copies every column except OrderBillID into the fields, leaving
    ''' the key and the status to the caller. It returns False without a message when no row is
    ''' found, and False with ErrorToString text added when a step raises. An error part-way leaves
    ''' earlier fields overwritten, which is why LoadFromDB clears the object on failure and Delete
    ''' runs this on a clone.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim objRecordSet As ADODB.Recordset
        ' The query text is plain digits after the key, as in Select * From SvcOrderBill Where
        ' OrderBillID= 42.
        objRecordSet = G_objService.DB_ExecSelectSQL("Select * From SvcOrderBill Where OrderBillID= " & lKey, False)
        ' Only the current row is read. EOF right after the query means no row matched, which
        ' returns False with ErrorMessage unchanged.
        If objRecordSet.EOF Then Return False
        ' Set before the copy starts; an error below jumps to L0, which turns the result back to
        ' False.
        LoadDataFromDB = True
        ' Integer columns pass through SB_MyVal and then CInt. A value outside Integer range makes
        ' CInt raise, which jumps to L0.
        lOrderCargoNameID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderCargoNameID").Value))
        lOrderCustomID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderCustomID").Value))
        lOrderCustomerID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderCustomerID").Value))
        lOrderQuantityID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderQuantityID").Value))
        lOrderSubQtyID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderSubQtyID").Value))
        lOrderProfitID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderProfitID").Value))
        lOrderShipperID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderShipperID").Value))
        lHBillID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("HBillID").Value))
        lOrderAirID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderAirID").Value))
        lOrderSeaID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderSeaID").Value))
        lOrderPortID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderPortID").Value))
        lTruckBillID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("TruckBillID").Value))
        lOrderDangerID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderDangerID").Value))
        lOrderStockID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderStockID").Value))
        lOrderDisVslvoyageID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderDisVslvoyageID").Value))
        lAirSeaType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("AirSeaType").Value))
        lImExType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("ImExType").Value))
        lWholePartType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("WholePartType").Value))
        lMBLDeliveryType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MBLDeliveryType").Value))
        ' String columns pass through SB_MyTrim; the setters never do, so only loaded text goes
        ' through it.
        strOrderBillCode = G_objService.SB_MyTrim(objRecordSet.Fields("OrderBillCode").Value)
        strSubOrderBillCode = G_objService.SB_MyTrim(objRecordSet.Fields("SubOrderBillCode").Value)
        strDRCode = G_objService.SB_MyTrim(objRecordSet.Fields("DRCode").Value)
        ' Date columns pass through DB_MyDate; the SQL builders later write them back as
        ' yyyy-MM-dd HH:mm:ss text.
        dtMakingDate = G_objService.DB_MyDate(objRecordSet.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objRecordSet.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("LatestPersonNo").Value)
        lTransModeType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("TransModeType").Value))
        lMstPayModeType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MstPayModeType").Value))
        lSubPayModeType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("SubPayModeType").Value))
        strAgentNo = G_objService.SB_MyTrim(objRecordSet.Fields("AgentNo").Value)
        strOpNo = G_objService.SB_MyTrim(objRecordSet.Fields("OpNo").Value)
        strSalesNo = G_objService.SB_MyTrim(objRecordSet.Fields("SalesNo").Value)
        strVessleName = G_objService.SB_MyTrim(objRecordSet.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(objRecordSet.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(objRecordSet.Fields("ShippingDate").Value)
        dtArriveDate = G_objService.DB_MyDate(objRecordSet.Fields("ArriveDate").Value)
        strLinerNo = G_objService.SB_MyTrim(objRecordSet.Fields("LinerNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(objRecordSet.Fields("CarrierNo").Value)
        strOrderAgentNo = G_objService.SB_MyTrim(objRecordSet.Fields("OrderAgentNo").Value)
        lStatusOrderBillType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("StatusOrderBillType").Value))
        strDepartmentNo = G_objService.SB_MyTrim(objRecordSet.Fields("DepartmentNo").Value)
        strOrderBillNote = G_objService.SB_MyTrim(objRecordSet.Fields("OrderBillNote").Value)
        strMBLNote = G_objService.SB_MyTrim(objRecordSet.Fields("MBLNote").Value)
        lMBLCloseFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MBLCloseFlag").Value))
        dtMBLCloseDate = G_objService.DB_MyDate(objRecordSet.Fields("MBLCloseDate").Value)
        strMBLClosePersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("MBLClosePersonNo").Value)
        lOverFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OverFlag").Value))
        dtOverDate = G_objService.DB_MyDate(objRecordSet.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("OverPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRecordSet.Fields("ClassNo").Value)
        strAirCarrierCode = G_objService.SB_MyTrim(objRecordSet.Fields("AirCarrierCode").Value)
        strVessleNameC = G_objService.SB_MyTrim(objRecordSet.Fields("VessleNameC").Value)
        lOBLInnerType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OBLInnerType").Value))
        lOrderOperateID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderOperateID").Value))
        strVessleNo = G_objService.SB_MyTrim(objRecordSet.Fields("VessleNo").Value)
        strVessleCode = G_objService.SB_MyTrim(objRecordSet.Fields("VessleCode").Value)
        dtPortOverDate = G_objService.DB_MyDate(objRecordSet.Fields("PortOverDate").Value)
        lOperateType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OperateType").Value))
        lOperateResult = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OperateResult").Value))
        lOrderVslvoyageID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderVslvoyageID").Value))
        strOverCode = G_objService.SB_MyTrim(objRecordSet.Fields("OverCode").Value)
        dtTrcRealETADate = G_objService.DB_MyDate(objRecordSet.Fields("TrcRealETADate").Value)
        dtTrcIssueNotiDate = G_objService.DB_MyDate(objRecordSet.Fields("TrcIssueNotiDate").Value)
        dtTrcDeVanDate = G_objService.DB_MyDate(objRecordSet.Fields("TrcDeVanDate").Value)
        strTrcMBadNote = G_objService.SB_MyTrim(objRecordSet.Fields("TrcMBadNote").Value)
        lTrcHEDIFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("TrcHEDIFlag").Value))
        strMstPayModeName = G_objService.SB_MyTrim(objRecordSet.Fields("MstPayModeName").Value)
        lWebMBLFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("WebMBLFlag").Value))
        dtWebMBLDate = G_objService.DB_MyDate(objRecordSet.Fields("WebMBLDate").Value)
        strWebMBLPersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("WebMBLPersonNo").Value)
        dtTrcATDDate = G_objService.DB_MyDate(objRecordSet.Fields("TrcATDDate").Value)
        lLockFeeFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("LockFeeFlag").Value))
        dtLockFeeDate = G_objService.DB_MyDate(objRecordSet.Fields("LockFeeDate").Value)
        strLockFeePersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("LockFeePersonNo").Value)
        strOP1No = G_objService.SB_MyTrim(objRecordSet.Fields("OP1No").Value)
        strOP2No = G_objService.SB_MyTrim(objRecordSet.Fields("OP2No").Value)
        strOP3No = G_objService.SB_MyTrim(objRecordSet.Fields("OP3No").Value)
        strOP4No = G_objService.SB_MyTrim(objRecordSet.Fields("OP4No").Value)
        strOP5No = G_objService.SB_MyTrim(objRecordSet.Fields("OP5No").Value)
        strSubDepNo = G_objService.SB_MyTrim(objRecordSet.Fields("SubDepNo").Value)
        strSectionNo = G_objService.SB_MyTrim(objRecordSet.Fields("SectionNo").Value)
        lMOut1ID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MOut1ID").Value))
        lMOut2ID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MOut2ID").Value))
        lMOut3ID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MOut3ID").Value))
        lVANType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("VANType").Value))
        dtPreETADate = G_objService.DB_MyDate(objRecordSet.Fields("PreETADate").Value)
        lMTransFlag = CInt(G_objService.SB_MyVal(objRecordSet.Fields("MTransFlag").Value))
        dtMTransDate = G_objService.DB_MyDate(objRecordSet.Fields("MTransDate").Value)
        strMBarCode = G_objService.SB_MyTrim(objRecordSet.Fields("MBarCode").Value)
        strBLCode = G_objService.SB_MyTrim(objRecordSet.Fields("BLCode").Value)
        strHBLNote = G_objService.SB_MyTrim(objRecordSet.Fields("HBLNote").Value)
        lHBLType = CInt(G_objService.SB_MyVal(objRecordSet.Fields("HBLType").Value)) '放单方已论重 1 已论体积 2 已论件 3
        dtSignDate = G_objService.DB_MyDate(objRecordSet.Fields("SignDate").Value)
        strSignPersonNo = G_objService.SB_MyTrim(objRecordSet.Fields("SignPersonNo").Value)
        dtCutOffDate = G_objService.DB_MyDate(objRecordSet.Fields("CutOffDate").Value)
        dtCloseDate = G_objService.DB_MyDate(objRecordSet.Fields("CloseDate").Value)
        dtPortOffDate = G_objService.DB_MyDate(objRecordSet.Fields("PortOffDate").Value)
        strUserDefined1 = G_objService.SB_MyTrim(objRecordSet.Fields("UserDefined1").Value)
        strUserDefined2 = G_objService.SB_MyTrim(objRecordSet.Fields("UserDefined2").Value)
        strUserDefined3 = G_objService.SB_MyTrim(objRecordSet.Fields("UserDefined3").Value)
        strUserDefined4 = G_objService.SB_MyTrim(objRecordSet.Fields("UserDefined4").Value)
        ' Decimal columns use CDec, so fractional parts are kept, while CInt on the Integer
        ' columns rounds them.
        cUserDefined5 = CDec(G_objService.SB_MyVal(objRecordSet.Fields("UserDefined5").Value))
        cUserDefined6 = CDec(G_objService.SB_MyVal(objRecordSet.Fields("UserDefined6").Value))
        dtUserDefined7 = G_objService.DB_MyDate(objRecordSet.Fields("UserDefined7").Value)
        dtUserDefined8 = G_objService.DB_MyDate(objRecordSet.Fields("UserDefined8").Value)
        lOrderCusQtyID = CInt(G_objService.SB_MyVal(objRecordSet.Fields("OrderCusQtyID").Value))
        ' Last column read. A new column needs a line here, one in GetUpdateSQL, a matching pair
        ' of entries in GetInsertSQL, a default in ClearData, a field and a property.
        lEditTimeStamp = CInt(G_objService.SB_MyVal(objRecordSet.Fields("EditTimeStamp").Value))
        Exit Function
' Appends to whatever ErrorMessage already held; the field is not reset first.
L0: strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function
    'Write Update Sql Statement
    Private Function GetUpdateSQL() As String
        ' Builds one Update that rewrites every column from the fields, whatever was changed, and
        ' targets the row by lOrderBillID. For example, a cleared object yields OrderCargoNameID
        ' =-1, MakingDate ='1900-01-01 00:00:00' and so on, ending with Where OrderBillID =-1.
        Dim strSQL As String
        strSQL = "Update SvcOrderBill Set "
        strSQL = strSQL & "OrderCargoNameID =" & lOrderCargoNameID & ","
        strSQL = strSQL & "OrderCustomID =" & lOrderCustomID & ","
        strSQL = strSQL & "OrderCustomerID =" & lOrderCustomerID & ","
        strSQL = strSQL & "OrderQuantityID =" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderSubQtyID =" & lOrderSubQtyID & ","
        strSQL = strSQL & "OrderProfitID =" & lOrderProfitID & ","
        strSQL = strSQL & "OrderShipperID =" & lOrderShipperID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "OrderAirID =" & lOrderAirID & ","
        strSQL = strSQL & "OrderSeaID =" & lOrderSeaID & ","
        strSQL = strSQL & "OrderPortID =" & lOrderPortID & ","
        strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
        strSQL = strSQL & "OrderDangerID =" & lOrderDangerID & ","
        strSQL = strSQL & "OrderStockID =" & lOrderStockID & ","
        strSQL = strSQL & "OrderDisVslvoyageID =" & lOrderDisVslvoyageID & ","
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
        strSQL = strSQL & "ImExType =" & lImExType & ","
        strSQL = strSQL & "WholePartType =" & lWholePartType & ","
        strSQL = strSQL & "MBLDeliveryType =" & lMBLDeliveryType & ","
        ' The first quoted value: the string goes through SB_FormatSQLString, and the quotes are
        ' added here around the result.
        strSQL = strSQL & "OrderBillCode ='" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "SubOrderBillCode ='" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "DRCode ='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        ' Dates are formatted with a 24-hour HH, so 14:05:09 is written as 14:05:09 and not as a
        ' 12-hour time.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "TransModeType =" & lTransModeType & ","
        strSQL = strSQL & "MstPayModeType =" & lMstPayModeType & ","
        strSQL = strSQL & "SubPayModeType =" & lSubPayModeType & ","
        strSQL = strSQL & "AgentNo ='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "OpNo ='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "VessleName ='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage ='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate ='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ArriveDate ='" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LinerNo ='" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "CarrierNo ='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "OrderAgentNo ='" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & "StatusOrderBillType =" & lStatusOrderBillType & ","
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "OrderBillNote ='" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "MBLNote ='" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strSQL = strSQL & "MBLCloseFlag =" & lMBLCloseFlag & ","
        strSQL = strSQL & "MBLCloseDate ='" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MBLClosePersonNo ='" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL & "OverDate ='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo ='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "AirCarrierCode ='" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "VessleNameC ='" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & "OBLInnerType =" & lOBLInnerType & ","
        strSQL = strSQL & "OrderOperateID =" & lOrderOperateID & ","
        strSQL = strSQL & "VessleNo ='" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "VessleCode ='" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "PortOverDate ='" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OperateType =" & lOperateType & ","
        strSQL = strSQL & "OperateResult =" & lOperateResult & ","
        strSQL = strSQL & "OrderVslvoyageID =" & lOrderVslvoyageID & ","
        strSQL = strSQL & "OverCode ='" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "TrcRealETADate ='" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcIssueNotiDate ='" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcDeVanDate ='" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TrcMBadNote ='" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & "TrcHEDIFlag =" & lTrcHEDIFlag & ","
        strSQL = strSQL & "MstPayModeName ='" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & "WebMBLFlag =" & lWebMBLFlag & ","
        strSQL = strSQL & "WebMBLDate ='" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "WebMBLPersonNo ='" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "TrcATDDate ='" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeeFlag =" & lLockFeeFlag & ","
        strSQL = strSQL & "LockFeeDate ='" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LockFeePersonNo ='" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strSQL = strSQL & "OP1No ='" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "OP2No ='" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "OP3No ='" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "OP4No ='" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "OP5No ='" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "SubDepNo ='" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MOut1ID =" & lMOut1ID & ","
        strSQL = strSQL & "MOut2ID =" & lMOut2ID & ","
        strSQL = strSQL & "MOut3ID =" & lMOut3ID & ","
        strSQL = strSQL & "VANType =" & lVANType & ","
        strSQL = strSQL & "PreETADate ='" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MTransFlag =" & lMTransFlag & ","
        strSQL = strSQL & "MTransDate ='" & Format(dtMTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MBarCode ='" & G_objService.SB_FormatSQLString(strMBarCode) & "',"
        strSQL = strSQL & "BLCode ='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "HBLNote ='" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & "HBLType =" & lHBLType & ","
        strSQL = strSQL & "SignDate ='" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "SignPersonNo ='" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"
        strSQL = strSQL & "CutOffDate ='" & Format(dtCutOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CloseDate ='" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PortOffDate ='" & Format(dtPortOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserDefined1 ='" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "UserDefined2 ='" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "UserDefined3 ='" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "UserDefined4 ='" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        ' The Decimal is joined into the text with &, with no quotes around it, like the Integer
        ' columns.
        strSQL = strSQL & "UserDefined5 =" & cUserDefined5 & ","
        strSQL = strSQL & "UserDefined6 =" & cUserDefined6 & ","
        strSQL = strSQL & "UserDefined7 ='" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserDefined8 ='" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OrderCusQtyID =" & lOrderCusQtyID & ","
        ' The last assignment has no trailing comma. A column added after it has to move the
        ' comma, or the statement will not parse.
        strSQL = strSQL & "EditTimeStamp =" & lEditTimeStamp & ""
        ' The key is never among the Set columns, so an update cannot change OrderBillID itself.
        strSQL = strSQL & " Where OrderBillID =" & lOrderBillID
        GetUpdateSQL = strSQL
    End Function
    'Write Insert Sql Statement
    Private Function GetInsertSQL() As String
        ' Builds an Insert whose column list and Values list are matched by position. OrderBillID
        ' is left out of both, and SaveToDB takes the new key from DB_GetInsertID. Values are
        ' quoted as in GetUpdateSQL: numbers bare, strings through SB_FormatSQLString in quotes,
        ' and dates as yyyy-MM-dd HH:mm:ss in quotes.
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderBill ("
        strSQL = strSQL & "OrderCargoNameID,"
        strSQL = strSQL & "OrderCustomID,"
        strSQL = strSQL & "OrderCustomerID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderSubQtyID,"
        strSQL = strSQL & "OrderProfitID,"
        strSQL = strSQL & "OrderShipperID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderAirID,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OrderDangerID,"
        strSQL = strSQL & "OrderStockID,"
        strSQL = strSQL & "OrderDisVslvoyageID,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "WholePartType,"
        strSQL = strSQL & "MBLDeliveryType,"
        strSQL = strSQL & "OrderBillCode,"
        strSQL = strSQL & "SubOrderBillCode,"
        strSQL = strSQL & "DRCode,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "TransModeType,"
        strSQL = strSQL & "MstPayModeType,"
        strSQL = strSQL & "SubPayModeType,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "OpNo,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ArriveDate,"
        strSQL = strSQL & "LinerNo,"
        strSQL = strSQL & "CarrierNo,"
        strSQL = strSQL & "OrderAgentNo,"
        strSQL = strSQL & "StatusOrderBillType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "OrderBillNote,"
        strSQL = strSQL & "MBLNote,"
        strSQL = strSQL & "MBLCloseFlag,"
        strSQL = strSQL & "MBLCloseDate,"
        strSQL = strSQL & "MBLClosePersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "AirCarrierCode,"
        strSQL = strSQL & "VessleNameC,"
        strSQL = strSQL & "OBLInnerType,"
        strSQL = strSQL & "OrderOperateID,"
        strSQL = strSQL & "VessleNo,"
        strSQL = strSQL & "VessleCode,"
        strSQL = strSQL & "PortOverDate,"
        strSQL = strSQL & "OperateType,"
        strSQL = strSQL & "OperateResult,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "OverCode,"
        strSQL = strSQL & "TrcRealETADate,"
        strSQL = strSQL & "TrcIssueNotiDate,"
        strSQL = strSQL & "TrcDeVanDate,"
        strSQL = strSQL & "TrcMBadNote,"
        strSQL = strSQL & "TrcHEDIFlag,"
        strSQL = strSQL & "MstPayModeName,"
        strSQL = strSQL & "WebMBLFlag,"
        strSQL = strSQL & "WebMBLDate,"
        strSQL = strSQL & "WebMBLPersonNo,"
        strSQL = strSQL & "TrcATDDate,"
        strSQL = strSQL & "LockFeeFlag,"
        strSQL = strSQL & "LockFeeDate,"
        strSQL = strSQL & "LockFeePersonNo,"
        strSQL = strSQL & "OP1No,"
        strSQL = strSQL & "OP2No,"
        strSQL = strSQL & "OP3No,"
        strSQL = strSQL & "OP4No,"
        strSQL = strSQL & "OP5No,"
        strSQL = strSQL & "SubDepNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MOut1ID,"
        strSQL = strSQL & "MOut2ID,"
        strSQL = strSQL & "MOut3ID,"
        strSQL = strSQL & "VANType,"
        strSQL = strSQL & "PreETADate,"
        strSQL = strSQL & "MTransFlag,"
        strSQL = strSQL & "MTransDate,"
        strSQL = strSQL & "MBarCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "HBLNote,"
        strSQL = strSQL & "HBLType,"
        strSQL = strSQL & "SignDate,"
        strSQL = strSQL & "SignPersonNo,"
        strSQL = strSQL & "CutOffDate,"
        strSQL = strSQL & "CloseDate,"
        strSQL = strSQL & "PortOffDate,"
        strSQL = strSQL & "UserDefined1,"
        strSQL = strSQL & "UserDefined2,"
        strSQL = strSQL & "UserDefined3,"
        strSQL = strSQL & "UserDefined4,"
        strSQL = strSQL & "UserDefined5,"
        strSQL = strSQL & "UserDefined6,"
        strSQL = strSQL & "UserDefined7,"
        strSQL = strSQL & "UserDefined8,"
        strSQL = strSQL & "OrderCusQtyID,"
        strSQL = strSQL & "EditTimeStamp"
        ' From here the values follow in the same order as the names above. Adding, removing or
        ' reordering one side without the other puts values in the wrong columns or makes the
        ' insert fail.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderCargoNameID & ","
        strSQL = strSQL & lOrderCustomID & ","
        strSQL = strSQL & lOrderCustomerID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderSubQtyID & ","
        strSQL = strSQL & lOrderProfitID & ","
        strSQL = strSQL & lOrderShipperID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderAirID & ","
        strSQL = strSQL & lOrderSeaID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lOrderDangerID & ","
        strSQL = strSQL & lOrderStockID & ","
        strSQL = strSQL & lOrderDisVslvoyageID & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & lWholePartType & ","
        strSQL = strSQL & lMBLDeliveryType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubOrderBillCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lTransModeType & ","
        strSQL = strSQL & lMstPayModeType & ","
        strSQL = strSQL & lSubPayModeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderAgentNo) & "',"
        strSQL = strSQL & lStatusOrderBillType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderBillNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLNote) & "',"
        strSQL = strSQL & lMBLCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtMBLCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBLClosePersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAirCarrierCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNameC) & "',"
        strSQL = strSQL & lOBLInnerType & ","
        strSQL = strSQL & lOrderOperateID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleCode) & "',"
        strSQL = strSQL & "'" & Format(dtPortOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOperateType & ","
        strSQL = strSQL & lOperateResult & ","
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverCode) & "',"
        strSQL = strSQL & "'" & Format(dtTrcRealETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcIssueNotiDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtTrcDeVanDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTrcMBadNote) & "',"
        strSQL = strSQL & lTrcHEDIFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstPayModeName) & "',"
        strSQL = strSQL & lWebMBLFlag & ","
        strSQL = strSQL & "'" & Format(dtWebMBLDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebMBLPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtTrcATDDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lLockFeeFlag & ","
        strSQL = strSQL & "'" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLockFeePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP1No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP2No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP3No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP4No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOP5No) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubDepNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & lMOut1ID & ","
        strSQL = strSQL & lMOut2ID & ","
        strSQL = strSQL & lMOut3ID & ","
        strSQL = strSQL & lVANType & ","
        strSQL = strSQL & "'" & Format(dtPreETADate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lMTransFlag & ","
        strSQL = strSQL & "'" & Format(dtMTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHBLNote) & "',"
        strSQL = strSQL & lHBLType & ","
        strSQL = strSQL & "'" & Format(dtSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSignPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtCutOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtPortOffDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserDefined4) & "',"
        strSQL = strSQL & cUserDefined5 & ","
        strSQL = strSQL & cUserDefined6 & ","
        strSQL = strSQL & "'" & Format(dtUserDefined7, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format(dtUserDefined8, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lOrderCusQtyID & ","
        ' Last value, with no trailing comma, matching EditTimeStamp as the last name.
        strSQL = strSQL & lEditTimeStamp & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every field to its cleared default and the status to Empty, so the next SaveToDB
    ''' inserts. ErrorMessage is left as it is. It runs from the constructor, after a failed
    ''' LoadFromDB and after a successful Delete, and callers can run it to start a new row on the
    ''' same object.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
        ' The key goes to -1 too, so LoadFromDB() with no argument after a clear returns False
        ' without querying.
        lOrderBillID = -1
        lOrderCargoNameID = -1
        lOrderCustomID = -1
        lOrderCustomerID = -1
        lOrderQuantityID = -1
        lOrderSubQtyID = -1
        lOrderProfitID = -1
        lOrderShipperID = -1
        lHBillID = -1
        lOrderAirID = -1
        lOrderSeaID = -1
        lOrderPortID = -1
        lTruckBillID = -1
        lOrderDangerID = -1
        lOrderStockID = -1
        lOrderDisVslvoyageID = -1
        lAirSeaType = -1
        lImExType = -1
        lWholePartType = -1
        lMBLDeliveryType = -1
        strOrderBillCode = ""
        strSubOrderBillCode = ""
        strDRCode = ""
        ' Unset dates hold 1900-01-01, which both SQL builders write as '1900-01-01 00:00:00'
        ' rather than Null.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lTransModeType = -1
        lMstPayModeType = -1
        lSubPayModeType = -1
        strAgentNo = ""
        strOpNo = ""
        strSalesNo = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = CDate("1900-01-01")
        dtArriveDate = CDate("1900-01-01")
        strLinerNo = ""
        strCarrierNo = ""
        strOrderAgentNo = ""
        lStatusOrderBillType = -1
        strDepartmentNo = ""
        strOrderBillNote = ""
        strMBLNote = ""
        lMBLCloseFlag = -1
        dtMBLCloseDate = CDate("1900-01-01")
        strMBLClosePersonNo = ""
        lOverFlag = -1
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        strClassNo = ""
        strAirCarrierCode = ""
        strVessleNameC = ""
        lOBLInnerType = -1
        lOrderOperateID = -1
        strVessleNo = ""
        strVessleCode = ""
        dtPortOverDate = CDate("1900-01-01")
        lOperateType = -1
        lOperateResult = -1
        lOrderVslvoyageID = -1
        strOverCode = ""
        dtTrcRealETADate = CDate("1900-01-01")
        dtTrcIssueNotiDate = CDate("1900-01-01")
        dtTrcDeVanDate = CDate("1900-01-01")
        strTrcMBadNote = ""
        lTrcHEDIFlag = -1
        strMstPayModeName = ""
        lWebMBLFlag = -1
        dtWebMBLDate = CDate("1900-01-01")
        strWebMBLPersonNo = ""
        dtTrcATDDate = CDate("1900-01-01")
        lLockFeeFlag = -1
        dtLockFeeDate = CDate("1900-01-01")
        strLockFeePersonNo = ""
        strOP1No = ""
        strOP2No = ""
        strOP3No = ""
        strOP4No = ""
        strOP5No = ""
        strSubDepNo = ""
        strSectionNo = ""
        lMOut1ID = -1
        lMOut2ID = -1
        lMOut3ID = -1
        lVANType = -1
        dtPreETADate = CDate("1900-01-01")
        lMTransFlag = -1
        dtMTransDate = CDate("1900-01-01")
        strMBarCode = ""
        strBLCode = ""
        strHBLNote = ""
        lHBLType = -1
        dtSignDate = CDate("1900-01-01")
        strSignPersonNo = ""
        dtCutOffDate = CDate("1900-01-01")
        dtCloseDate = CDate("1900-01-01")
        dtPortOffDate = CDate("1900-01-01")
        strUserDefined1 = ""
        strUserDefined2 = ""
        strUserDefined3 = ""
        strUserDefined4 = ""
        ' Nothing assigned to a Decimal gives 0, so these two fields clear to 0 rather than the -1
        ' used for Integer fields.
        cUserDefined5 = Nothing
        cUserDefined6 = Nothing
        dtUserDefined7 = CDate("1900-01-01")
        dtUserDefined8 = CDate("1900-01-01")
        lOrderCusQtyID = -1
        lEditTimeStamp = -1
    End Sub
    ''' <summary>
    ''' Called only from the constructor. It leaves the object Empty with every field at its
    ''' ClearData default.
    ''' </summary>
    Private Sub SetDefaultNew()

        ClearData()


    End Sub
    ''' <summary>
    ''' Called by each setter after a real change. Only Loaded moves, to Changed. Empty stays Empty
    ''' so new data is still inserted, Changed stays Changed, New stays New, and any unlisted status
    ''' is left alone. Nothing here returns to Loaded; only LoadFromDB, SaveToDB or the ObjStatus
    ''' setter does that.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusEmpty
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
        End Select
    End Sub

End Class
