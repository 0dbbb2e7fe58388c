' Holds one order bill record in memory and tracks whether it has been edited since it was loaded.
' Most data properties store their own field and call ChangeObjStatus only when the new value
' differs. Six of them (DRCode, StatusOrderBillType, DepartmentNo, MBLCloseFlag, OverFlag,
' LockFeeFlag) also append a readable before-and-after entry to strOBLChangeLog. Those entries and
' LoadFromDB both call into G_objService, so a connected service has to be in place before a
' record is loaded or its logged fields are edited. LoadFromDB fills the fields by key, resets the
' status to Saved and reports any failure as False with text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports AWSysPrevlige
Imports AWTruckMain
Imports Fennoza.AWSysScript

Partial Public Class SvcOrderBill
	Inherits SysBaseCargo

    '组的相同属性和方法



    '服务对象的数据属性




    '2007.07.20 新增TRC自动抓取信息
    '2008.05.29

    '10-04-06

    '2010.10.14 增加突发情况表标识
    'end add

    '2011-03-18 add 预计到港时间
	'2011.05.21 MBarCode
    '2012.03.11 记录业务流程节点 for TrcCG
    '2012.12.26 记录SvcOBL修改日志


    Sub New()
        ' The constructor sets no service of its own, and within this class G_objService is
        ' assigned only by SetService.
        SetDefaultNew()
	End Sub
	
	''' <summary>
	''' The server is kept only when it reports a live connection. Otherwise the function returns
	''' False and the service already held is left as it was.
	''' </summary>
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		'设置服务器
		If objSvc.DB_IsConnect = True Then
			' Every database call in this class goes through G_objService: LoadFromDB checks its
			' connection, and the logging setters use it for field captions and for the status
			' text lookup.
			G_objService = objSvc
			G_objService = objSvc
            Return True
		Else
            ' No text is placed in strErrorMsg on this branch, so the Boolean result is the only
            ' sign that the server was refused.
            Return False
        End If
	End Function

	
	''' <summary>
	''' lObjStatus also gates the change log. While it holds the enum's zero value, the logging
	''' setters skip their entries, so a status written through this property decides whether later
	''' edits are recorded.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Assigning the status here bypasses ChangeObjStatus.
			If lObjStatus <> Value Then lObjStatus = Value
		End Set
	End Property
	
	''' <summary>
	''' LoadFromDB appends to strErrorMsg and never clears it itself, so after a failed load
	''' followed by a good one, the old text can still be read here.
	''' </summary>
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' SysFlowAtt and the two SysInit switches below are plain stores that skip ChangeObjStatus, so
	''' setting them never marks the record as modified.
	''' </summary>
	Public Property SysFlowAtt() As String
		Get
            SysFlowAtt = strSysFlowAtt
		End Get
		Set(ByVal Value As String)
            strSysFlowAtt = Value
		End Set
	End Property

    Public Property SysInitTruckBill() As Boolean
        Get
            SysInitTruckBill = bInitAddTruckBill
        End Get
        Set(ByVal Value As Boolean)
            bInitAddTruckBill = Value
        End Set
    End Property
    Public Property SysInitTruckWithOBLID() As Boolean
        Get
            SysInitTruckWithOBLID = bInitTruckWithOBLID
        End Get
        Set(ByVal Value As Boolean)
            bInitTruckWithOBLID = Value
        End Set
    End Property

#Region "属性的设置函数"
	Public Property OrderBillID() As Integer
		Get
            ' LoadFromDB reads this ID when it is called without a key, and it overwrites the ID
            ' when a load with an explicit key succeeds.
            Return lOrderBillID
		End Get
		Set(ByVal Value As Integer)
            ' Unlike the data setters, changing the ID does not mark the record as changed.
            lOrderBillID = Value
        End Set
    End Property


    Public Property OrderCargoNameID() As Integer
		Get
            Return lOrderCargoNameID
		End Get
		Set(ByVal Value As Integer)
            If lOrderCargoNameID <> Value Then
                lOrderCargoNameID = Value
                ' ChangeObjStatus runs only when the value actually differs, so assigning the
                ' current value leaves the record unmodified. The setters below follow the same
                ' pattern.
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderCustomID() As Integer
		Get
            Return lOrderCustomID
		End Get
		Set(ByVal Value As Integer)
            If lOrderCustomID <> Value Then
                lOrderCustomID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderCustomerID() As Integer
		Get
            Return lOrderCustomerID
        End Get
		Set(ByVal Value As Integer)
            If lOrderCustomerID <> Value Then
                lOrderCustomerID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderQuantityID() As Integer
		Get
            Return lOrderQuantityID
        End Get
		Set(ByVal Value As Integer)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderSubQtyID() As Integer
		Get
            Return lOrderSubQtyID
        End Get
		Set(ByVal Value As Integer)
            If lOrderSubQtyID <> Value Then
                lOrderSubQtyID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderProfitID() As Integer
		Get
            Return lOrderProfitID
        End Get
		Set(ByVal Value As Integer)
            If lOrderProfitID <> Value Then
                lOrderProfitID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderShipperID() As Integer
		Get
            Return lOrderShipperID
        End Get
		Set(ByVal Value As Integer)
            If lOrderShipperID <> Value Then
                lOrderShipperID = Value
                ChangeObjStatus()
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
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAirID() As Integer
		Get
            Return lOrderAirID
        End Get
		Set(ByVal Value As Integer)
            If lOrderAirID <> Value Then
                lOrderAirID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property

	Public Property OrderSeaID() As Integer
		Get
            Return lOrderSeaID
        End Get
		Set(ByVal Value As Integer)
            If lOrderSeaID <> Value Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderPortID() As Integer
		Get
            Return lOrderPortID
        End Get
		Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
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
	
	Public Property OrderDangerID() As Integer
		Get
            Return lOrderDangerID
        End Get
		Set(ByVal Value As Integer)
            If lOrderDangerID <> Value Then
                lOrderDangerID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property

	Public Property OrderStockID() As Integer
		Get
			OrderStockID = lOrderStockID
		End Get
		Set(ByVal Value As Integer)
            If lOrderStockID <> Value Then
                lOrderStockID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property OrderDisVslvoyageID() As Integer
		Get
            Return lOrderDisVslvoyageID
        End Get
		Set(ByVal Value As Integer)
            If lOrderDisVslvoyageID <> Value Then
                lOrderDisVslvoyageID = Value
                ChangeObjStatus()
            End If
		End Set
	End Property


    ''' <summary>
    ''' The type codes from here down are stored as given, with no range check. Any integer that
    ''' differs from the current one counts as an edit, including 0.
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


    Public Property MBLDeliveryType() As Integer
        Get
            Return lMBLDeliveryType
        End Get
        Set(ByVal Value As Integer)
            If lMBLDeliveryType <> Value Then
                lMBLDeliveryType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillCode() As String
		Get
            Return strOrderBillCode
        End Get
		Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so switching between them
            ' counts as no change and does not mark the record modified. The same holds for every
            ' string setter here.
            If strOrderBillCode <> Value Then
                strOrderBillCode = Value
                ChangeObjStatus()
            End If
		End Set
	End Property
	
	Public Property SubOrderBillCode() As String
		Get
            Return strSubOrderBillCode
        End Get
		Set(ByVal Value As String)
            If strSubOrderBillCode <> Value Then
                strSubOrderBillCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DRCode() As String
        Get
            Return strDRCode
        End Get
        Set(ByVal Value As String)
            If strDRCode <> Value Then
                ' The comparison with Nothing tests lObjStatus against the enum's zero value. An
                ' entry is written only when the old code is non-empty, so filling in a blank code
                ' is not logged, while changing or clearing an existing one is. For example, "A1"
                ' to "B2" appends caption 1016 followed by "(A1->B2)".
                If strDRCode <> "" And lObjStatus <> Nothing Then
                    ' G_objService is reached only on this logging branch. While lObjStatus is
                    ' zero or the old code is blank, the code can change with no service set at
                    ' all.
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1016) & "(" & strDRCode & "->" & Value & ")"
                End If
                ' The field is updated after the log line because that line needs the old code. If
                ' the two lines were swapped, the new code would appear on both sides of the
                ' arrow.
                strDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
		Get
            Return dtMakingDate
        End Get
		Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                ' Dates before the year 1900 are dropped without an error and without marking the
                ' record changed. The default Date value, in year 1, therefore leaves the old
                ' making date in place.
                If Year(Value) >= 1900 Then
                    dtMakingDate = Value
                    ChangeObjStatus()
                End If
            End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
            Return strMakingPersonNo
        End Get
		Set(ByVal Value As String)
            ' The making person has no year filter of its own, so it changes even when the
            ' matching MakingDate value was dropped for being before 1900.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike MakingDate, LatestDate has no year check. The default Date value is stored and marks
    ''' the record changed whenever the old date was anything else.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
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
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property TransModeType() As Integer
		Get
            Return lTransModeType
        End Get
		Set(ByVal Value As Integer)
            If lTransModeType <> Value Then
                lTransModeType = Value
                ChangeObjStatus()
            End If
		End Set
	End Property

	Public Property MstPayModeType() As Integer
		Get
            Return lMstPayModeType
        End Get
		Set(ByVal Value As Integer)
            If lMstPayModeType <> Value Then
                lMstPayModeType = Value
                ChangeObjStatus()
            End If
		End Set
	End Property


	Public Property SubPayModeType() As Integer
		Get
            Return lSubPayModeType
        End Get
		Set(ByVal Value As Integer)
            If lSubPayModeType <> Value Then
                lSubPayModeType = Value
                ChangeObjStatus()
            End If
		End Set
	End Property


    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OPNo() As String
        Get
            OPNo = strOPNo
        End Get
        Set(ByVal Value As String)
            If strOPNo <> Value Then
                strOPNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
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
    ''' <summary>
    ''' The Date comparison includes the time of day, so setting 10:00 on a day already stored at
    ''' 09:00 still counts as a change. The same holds for every Date setter in this class.
    ''' </summary>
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
	
	Public Property ArriveDate() As Date
		Get
            Return dtArriveDate
        End Get
		Set(ByVal Value As Date)
            If dtArriveDate <> Value Then
                dtArriveDate = Value
                ChangeObjStatus()
            End If
		End Set
	End Property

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

    Public Property AirCarrierCode() As String
        Get
            AirCarrierCode = strAirCarrierCode
        End Get
        Set(ByVal Value As String)
            If strAirCarrierCode <> Value Then
                strAirCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderAgentNo() As String
        Get
            Return strOrderAgentNo
        End Get
        Set(ByVal Value As String)
            If strOrderAgentNo <> Value Then
                strOrderAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

	''' <summary>
	''' Changes to this status are logged as display text, not as raw codes.
	''' </summary>
	Public Property StatusOrderBillType() As Integer
		Get
            Return lStatusOrderBillType
        End Get
        Set(ByVal Value As Integer)
            If lStatusOrderBillType <> Value Then
                ' Only a change away from a non-zero status is logged, and only while lObjStatus
                ' is not the enum's zero value. The first status given to a record is never
                ' written to the change log.
                If lStatusOrderBillType <> 0 And lObjStatus <> Nothing Then
                    Dim strNewStatus As String = ""
                    Dim strOldStatus As String = ""

                    ' 2009.05.20
                    Dim rs As Recordset
 
                    Dim rs1 As Recordset
                    
                    ' Both the old and new codes are turned into display text from the sysconst
                    ' rows with convertidx 93. Where no row matches, the bare number is used
                    ' instead. For example, a change from 2 to 5 with no matching rows appends
                    ' caption 1041 followed by "(2->5)". Each logged change costs two queries.
                    rs1 = G_objService.DB_ExecSelectSQL("Select language0 From sysconst  Where convertidx=93 and  constvalue=" & lStatusOrderBillType, False)
                    ' EOF being False means at least one row matched. Only the first row's
                    ' language0 is read, so duplicate constant rows cannot yield two names.
                    If rs1.EOF = False Then
                        strOldStatus = G_objService.SB_MyTrim(rs1.Fields("language0").Value)
                    Else
                        strOldStatus = G_objService.SB_MyTrim(lStatusOrderBillType)
                    End If
                    ' rs1 is closed before the second query runs, so at most one of the two
                    ' recordsets is open at a time.
                    rs1.Close()
                    
                    ' Value is an Integer, so the query text carries only its digits; for 5, the
                    ' condition ends in constvalue=5.
                    rs = G_objService.DB_ExecSelectSQL("Select language0 From sysconst  Where convertidx=93 and  constvalue=" & Value, False)
                    If rs.EOF = False Then
                        strNewStatus = G_objService.SB_MyTrim(rs.Fields("language0").Value)
                    Else
                        strNewStatus = G_objService.SB_MyTrim(Value)
                    End If
                    rs.Close()
                    ' Entries are appended with no separator, so several logged changes form one
                    ' continuous string.
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1041) & "(" & strOldStatus & "->" & strNewStatus & ")"
                End If
				' This is assigned only after the log entry, because the entry reads the old value
				' from the field.
				lStatusOrderBillType = Value
				' ChangeObjStatus runs whether or not an entry was logged, so the first status
				' given to a record still marks it changed.
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DepartmentNo() As String
		Get
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                ' This follows the same rule as DRCode, with caption 1042, so moving away from a
                ' blank department is not logged.
                If strDepartmentNo <> "" And lObjStatus <> Nothing Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1042) & "(" & strDepartmentNo & "->" & Value & ")"
                End If
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    
    Public Property OrderBillNote() As String
        Get
            OrderBillNote = strOrderBillNote
        End Get
        Set(ByVal Value As String)
            If strOrderBillNote <> Value Then
                strOrderBillNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	Public Property MBLNote() As String
		Get
			MBLNote = strMBLNote
		End Get
		Set(ByVal Value As String)
            If strMBLNote <> Value Then
                strMBLNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

	Public Property MBLCloseFlag() As Integer
		Get
			MBLCloseFlag = lMBLCloseFlag
		End Get
		Set(ByVal Value As Integer)
            If lMBLCloseFlag <> Value Then
                ' Only a change away from a non-zero flag is logged. A change from 0 to 1 goes
                ' unrecorded, while 1 to 0 appends caption 1045 followed by "(1->0)".
                If lMBLCloseFlag <> 0 And lObjStatus <> Nothing Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1045) & "(" & lMBLCloseFlag.ToString & "->" & Value.ToString & ")"
                End If
                lMBLCloseFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The close flag, its date and its person are independent properties. Setting MBLCloseFlag
    ''' fills in neither of the other two, so callers set all three themselves.
    ''' </summary>
    Public Property MBLCloseDate() As Date
        Get
            Return dtMBLCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtMBLCloseDate <> Value Then
                dtMBLCloseDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MBLClosePersonNo() As String
		Get
			MBLClosePersonNo = strMBLClosePersonNo
		End Get
		Set(ByVal Value As String)
            If strMBLClosePersonNo <> Value Then
                strMBLClosePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OverFlag() As Integer
		Get
			OverFlag = lOverFlag
		End Get
		Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                ' This follows the same logging rule as MBLCloseFlag, with caption 1048.
                If lOverFlag <> 0 And lObjStatus <> Nothing Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1048) & "(" & lOverFlag.ToString & "->" & Value.ToString & ")"
                End If
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    ''' <summary>
    ''' OverDate and OverPersonNo are likewise left alone when OverFlag changes; each one is set
    ''' separately.
    ''' </summary>
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OverPersonNo() As String
		Get
			OverPersonNo = strOverPersonNo
		End Get
		Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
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

    Public Property VessleNameC() As String
        Get
            Return strVessleNameC
        End Get
        Set(ByVal Value As String)
            If strVessleNameC <> Value Then
                strVessleNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OBLInnerType() As Integer
        Get
            Return lOBLInnerType
        End Get
        Set(ByVal Value As Integer)
            If lOBLInnerType <> Value Then
                lOBLInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property OrderOperateID() As Integer
		Get
            Return lOrderOperateID
		End Get
		Set(ByVal Value As Integer)
            If lOrderOperateID <> Value Then
                lOrderOperateID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VessleNo() As String
        Get
            Return strVessleNo
        End Get
        Set(ByVal Value As String)
            If strVessleNo <> Value Then
                strVessleNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VessleCode() As String
        Get
            Return strVessleCode
        End Get
        Set(ByVal Value As String)
            If strVessleCode <> Value Then
                strVessleCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' DateTime and Date are the same type in VB, so this compares and stores exactly like the
    ''' other date properties.
    ''' </summary>
    Public Property PortOverDate() As DateTime
        Get
            Return dtPortOverDate
        End Get
        Set(ByVal Value As DateTime)
            If dtPortOverDate <> Value Then
                dtPortOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateType() As Integer
        Get
            Return lOperateType
        End Get
        Set(ByVal Value As Integer)
            If lOperateType <> Value Then
                lOperateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OperateResult() As Integer
        Get
            Return lOperateResult
        End Get
        Set(ByVal Value As Integer)
            If lOperateResult <> Value Then
                lOperateResult = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderVslvoyageID() As Integer
		Get
            Return lOrderVslvoyageID
		End Get
		Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverCode() As String
        Get
            Return strOverCode
        End Get
        Set(ByVal Value As String)
            If strOverCode <> Value Then
                strOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ==========start 2006-08-25===========
    Public Property TrcRealETADate() As Date
        Get
            Return dtTrcRealETADate
        End Get
        Set(ByVal Value As Date)
            ' There is no year filter here, unlike MakingDate, so the default Date value is
            ' accepted like any other. The same holds for the other Trc dates.
            If dtTrcRealETADate <> Value Then
                dtTrcRealETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcIssueNotiDate() As Date
        Get
            Return dtTrcIssueNotiDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcIssueNotiDate <> Value Then
                dtTrcIssueNotiDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrcDeVanDate() As Date
        Get
            Return dtTrcDeVanDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcDeVanDate <> Value Then
                dtTrcDeVanDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TrcMBadNote() As String
        Get
            Return strTrcMBadNote
        End Get
        Set(ByVal Value As String)
            If strTrcMBadNote <> Value Then
                strTrcMBadNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike MBLCloseFlag, OverFlag and LockFeeFlag, changes to this flag are never written to the
    ''' change log.
    ''' </summary>
    Public Property WebMBLFlag() As Integer
        Get
            Return lWebMBLFlag
        End Get
        Set(ByVal Value As Integer)
            If lWebMBLFlag <> Value Then
                lWebMBLFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebMBLDate() As Date
        Get
            Return dtWebMBLDate
        End Get
        Set(ByVal Value As Date)
            If dtWebMBLDate <> Value Then
                dtWebMBLDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebMBLPersonNo() As String
        Get
            Return strWebMBLPersonNo
        End Get
        Set(ByVal Value As String)
            If strWebMBLPersonNo <> Value Then
                strWebMBLPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' ==========End===========

    '2005.07.11
    Public Property MstPayModeName() As String
        Get
            Return strMstPayModeName
        End Get
        Set(ByVal Value As String)
            ' The pay mode name is stored separately from MstPayModeType. Changing one does not
            ' update the other, so the two can disagree if only one is set.
            If strMstPayModeName <> Value Then
                strMstPayModeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '2007.07.20 新增TRC自动抓取信息
    Public Property TrcATDDate() As Date
        Get
            Return dtTrcATDDate
        End Get
        Set(ByVal Value As Date)
            If dtTrcATDDate <> Value Then
                dtTrcATDDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '2008.05.29
    Public Property LockFeeFlag() As Integer
        Get
            Return lLockFeeFlag
        End Get
        Set(ByVal Value As Integer)
            If lLockFeeFlag <> Value Then
                ' This follows the same logging rule as MBLCloseFlag, with caption 1078.
                If lLockFeeFlag <> 0 And lObjStatus <> Nothing Then
                    strOBLChangeLog &= G_objService.DB_GetFieldCaption(1078) & "(" & lLockFeeFlag.ToString & "->" & Value.ToString & ")"
                End If
                ' As with the other logged flags, the field is assigned only after the entry,
                ' because the entry reads the old value.
                lLockFeeFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '2008.05.29
    Public Property LockFeeDate() As Date
        Get
            ' Setting LockFeeFlag leaves LockFeeDate and LockFeePersonNo as they were, so each of
            ' them is set on its own.
            Return dtLockFeeDate
        End Get
        Set(ByVal Value As Date)
            If dtLockFeeDate <> Value Then
                dtLockFeeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '2008.05.29
    Public Property LockFeePersonNo() As String
        Get
            Return strLockFeePersonNo
        End Get
        Set(ByVal Value As String)
            If strLockFeePersonNo <> Value Then
                strLockFeePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '10-04-06
    Public Property OP1No() As String
        Get
            Return strOP1No
        End Get
        Set(ByVal Value As String)
            ' OP1No to OP5No are separate fields that follow identical rules, and none of them is
            ' tied to OPNo.
            If strOP1No <> Value Then
                strOP1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OP2No() As String
        Get
            Return strOP2No
        End Get
        Set(ByVal Value As String)
            If strOP2No <> Value Then
                strOP2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OP3No() As String
        Get
            Return strOP3No
        End Get
        Set(ByVal Value As String)
            If strOP3No <> Value Then
                strOP3No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OP4No() As String
        Get
            Return strOP4No
        End Get
        Set(ByVal Value As String)
            If strOP4No <> Value Then
                strOP4No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OP5No() As String
        Get
            Return strOP5No
        End Get
        Set(ByVal Value As String)
            If strOP5No <> Value Then
                strOP5No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubDepNo() As String
        Get
            Return strSubDepNo
        End Get
        Set(ByVal Value As String)
            ' SubDepNo and SectionNo are not linked to DepartmentNo. Unlike DepartmentNo, changes
            ' to them are never logged.
            If strSubDepNo <> Value Then
                strSubDepNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MOut1ID() As Integer
        Get
            Return lMOut1ID
        End Get
        Set(ByVal Value As Integer)
            ' The three MOut IDs follow the plain pattern: compare, store, then mark the record
            ' changed.
            If lMOut1ID <> Value Then
                lMOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MOut2ID() As Integer
        Get
            Return lMOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lMOut2ID <> Value Then
                lMOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MOut3ID() As Integer
        Get
            Return lMOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lMOut3ID <> Value Then
                lMOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VANType() As Integer
        Get
            Return lVANType
        End Get
        Set(ByVal Value As Integer)
            If lVANType <> Value Then
                lVANType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    'end add

    '2011-03-18 add 预计到港时间
    Public Property PreETADate() As Date
        Get
            Return dtPreETADate
        End Get
        Set(ByVal Value As Date)
            ' The expected arrival date has no year filter, so a default Date value replaces a
            ' real one and marks the record changed.
            If dtPreETADate <> Value Then
                dtPreETADate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
	'2011.05.21 MBarCode
	Public Property MBarCode() As String
		Get
			Return strMBarCode
		End Get
		Set(ByVal Value As String)
			' This is the last tracked field. A new tracked property needs the same
			' compare-then-ChangeObjStatus shape, or edits to it will not mark the record changed.
			If strMBarCode <> Value Then
				strMBarCode = Value
				ChangeObjStatus()
			End If
		End Set
    End Property
#End Region

    ''' <summary>
    ''' Loads the record with key lKey, or with the current OrderBillID when lKey is left at -1. It
    ''' returns True only when the service is connected and LoadDataFromDB succeeds. On that path
    ''' the ID is taken from the key and the status is set to Saved.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error raised while loading, including one inside LoadDataFromDB, lands on
        ' L1, so the caller sees False instead of an exception.
        On Error GoTo L1
        Dim bResult As Boolean
        ' Any negative argument, not only the default -1, means the current ID is used.
        If (lKey < 0) Then
            ' For example, LoadFromDB() on a record whose OrderBillID is 57 loads key 57.
            ' LoadFromDB(12) loads key 12, and this method writes 12 into the ID only when the
            ' load succeeds. A key of 0 is not negative and is passed on as it is.
            lKey = lOrderBillID
        End If
        ' A negative key from both the argument and the stored ID leaves at once with False. No
        ' error message is set and the data is not cleared, unlike the other failure paths.
        If (lKey < 0) Then
            Exit Function
        End If
        ' bResult is already False from its declaration and becomes True only on the single
        ' success branch.
        bResult = False

        ' If G_objService was never set, this member access raises a runtime error, and On Error
        ' sends it to L1. The caller then gets False rather than an exception.
        If G_objService.DB_IsConnect = True Then
            If LoadDataFromDB(lKey) = True Then
                ' The stored ID is only overwritten once the load has succeeded.
                lOrderBillID = lKey
                bResult = True
            Else
                ' A load that returns False without raising an error takes the same cleanup path
                ' as a raised error, so the fields are cleared in both cases.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' This is set after the data is in place, so a freshly loaded record starts out as Saved
        ' whatever status the load left behind.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatusSaved

        ' Only the success branch reaches this point, so the result here is always True.
        ' strErrorMsg is not touched on this path.
        LoadFromDB = bResult
        Exit Function
' This is the shared failure path. The fields are cleared so no half-loaded record remains, and
' the runtime error text is added to strErrorMsg. strErrorMsg is not reset here, so the
' missing-connection text or earlier failure text stays in front of it.
L1:
        ' An error raised inside ClearData is not caught here, because VB does not route an error
        ' raised inside an active handler back to that same handler; it goes up to the caller
        ' instead.
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

End Class
