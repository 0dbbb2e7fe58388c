' Keeps one SvcReport row in memory and moves it to and from the database through G_objService.
' LoadFromDB and Delete read the row with LoadDataFromDB, SaveToDB writes it with the statement
' that GetInsertSQL or GetUpdateSQL builds, CopyFromDB turns a row into an unsaved copy, and
' ClearData resets every field. The property setters and these methods share lObjStatus: a real
' edit moves a LOADED object to CHANGED through ChangeObjStatus, and a successful load or save
' sets LOADED again. That status alone decides between insert, update and no write. lReportID is
' the other shared state: it is the key for reads, updates and deletes, and -1 on a cleared or
' copied object. A connected service has to be in G_objService before any database method runs,
' and each failure comes back as False plus text in strErrorMsg.
Option Strict Off
Option Explicit On

Imports CalvoBex
Imports EvaluationEngine
Imports ADODB

''' <summary>
''' One row of the SvcReport table, keyed by ReportID. lObjStatus tells SaveToDB whether to insert
''' (NEW), update (CHANGED) or skip (LOADED). Every database method goes through G_objService, which
''' must refer to a connected service before the call.
''' </summary>
Public Class SvcReport
Inherits SysBaseCargo
	''''''''''''''''''''''
	'' G_objService:  提供服务调用通道
	'' 本类中，所有错误信息保存于strErrorMsg[公共属性：ErrorMessage]变量中。
	''  注意，这个变量正常情况下是空 [ strErrorMsg.Length()>0 意味着存在错误 ]
	'' 调用所有可能会出错的方法/函数前，请正确设置G_objService引用指针，
	'' 并确保strErrorMsg为空字符串 ：   strErrorMsg = ""
	'' 使用 On Error GoTo 。。。。 ， 在出错的时候（除了特殊情况），
	''        以“strErrorMsg = strErrorMsg & ErrorToString() 语句终结
	''''''''''''''''''''''
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Methods only append to this text and never clear it, so callers must empty it before each
	''' call to tell a new failure from an old one. A False return can come with no text at all, for
	''' example when LoadFromDB or CopyFromDB is left without a usable key.
	''' </summary>
	Private strErrorMsg As String 'Keep empty if no error
	
	
	'数据项
	Private lReportID As Integer
	''' <summary>
	''' SaveToDB fills this one field by itself: if it is empty when an insert starts,
	''' FL_GenerateFlowNo(20, "") supplies a value before GetInsertSQL runs. GetUpdateSQL writes the
	''' field exactly as held, so an update never generates a number and can store an empty WWLNO.
	''' </summary>
	Private strWWLNO As String
	Private strPONO As String
	Private strShipmentNO As String
	Private strDNNO As String
	Private lShipmentType As Integer
	Private lShipmentModelType As Integer
	Private lBLType As Integer
	Private lIncotermType As Integer
	''' <summary>
	''' Held as a Date like every other dt field. LoadDataFromDB reads it with DB_MyDate, ClearData
	''' sets it to 1900-01-01, and both SQL builders write it as a quoted 'yyyy-MM-dd HH:mm:ss'
	''' string rather than a bare value.
	''' </summary>
	Private dtCOONO As Date
	Private strCarrier As String
	Private lRGType As Integer
	Private strPOL As String
	Private strPOD As String
	Private dtRETD As Date
	Private dtRETA As Date
	Private lComodityType As Integer
	Private strDGClassfication As String
	Private strUNCode As String
	Private strContainerType As String
	''' <summary>
	''' Decimal fields go into both SQL statements unquoted. VB concatenation turns them into text
	''' using the current culture's number format, so an amount of 12.5 appears as 12.5 only where
	''' that culture uses a period as its decimal separator.
	''' </summary>
	Private cContainerAmount As Decimal
	Private cQuantity As Decimal
	Private cGW As Decimal
	Private cNW As Decimal
	Private cVolume As Decimal
	Private dtCargoReadyDate As Date
	Private dtReceiveBKGDate As Date
	Private dtInputDate As Date
	Private dtSendBKGDate As Date
	Private dtBKGDate As Date
	Private strPort As String
	Private strLane As String
	Private strVessel As String
	Private strBookingNO As String
	Private dtBKGConfirmDate As Date
	Private strBLNO As String
	Private strHBLNO As String
	''' <summary>
	''' This is a Date, not a number. ClearData sets it to 1900-01-01, LoadDataFromDB reads it with
	''' DB_MyDate, and both SQL builders quote it like the other dates.
	''' </summary>
	Private dtPreAlloCheckFlag As Date
	Private dtEstimatedCntrLoadDate As Date
	Private dtCntrLoadDate As Date
	Private cUSDAmount As Decimal
	Private lOFPaidFlag As Integer
	Private dtDGSubmitDate As Date
	Private dtReceiveCustomDocDate As Date
	Private dtSOCheckDate As Date
	Private dtExchangeBLDate As Date
	Private dtExchangeEquipmentListDate As Date
	Private dtEstimateLoadDate As Date
	Private dtDeliveryPlantDate As Date
	Private dtActualLoadDate As Date
	Private dtEnterPortDate As Date
	Private dtAcceptDate As Date
	Private dtContainerLoadDate As Date
	Private strDamageRemark As String
	Private dtContraLoadDate As Date
	Private strContainerNO As String
	''' <summary>
	''' Kept apart from dtReceiveCustomDocDate and dtReceiveCustomsdocsDate. Each of the three has
	''' its own property, its own column in the SELECT, UPDATE and INSERT, and its own line in
	''' ClearData, so a value set through one never appears through the others.
	''' </summary>
	Private dtReceiveCustomsDocs As Date
	Private dtCompleteDocsDate As Date
	Private dtEstimatedCustomsDeclarationDate As Date
	Private dtSendCustomsDocsDate As Date
	Private dtSendExchangeBLDate As Date
	Private dtReceiveCustomsdocsDate As Date
	Private dtBLReceiveDate As Date
	Private dtExchangCICDate As Date
	Private dtCompleteCIC As Date
	Private dtSOCheckTwoDate As Date
	Private strDocsRemark As String
	Private dtCheckDocsDate As Date
	Private dtQuarantinedeclarationDate As Date
	Private dtCustomsclearanceDate As Date
	Private dtCustomsDeclarationDate As Date
	Private dtInformCIQDate As Date
	Private dtCompleteCIQDate As Date
	Private dtInformCustomsInspectionDate As Date
	Private dtCompleteCustomsInspectionDate As Date
	Private dtCICReleaseDate As Date
	Private dtCustomsReleaseDate As Date
	Private dtSecondCustomsReleaseDate As Date
	Private strPreRecordedSingleDeclaration As String
	''' <summary>
	''' Declared among the early fields, but read and written after lClearanceType in LoadDataFromDB
	''' and in both SQL builders. Declaration order has no effect. Only the order inside
	''' GetInsertSQL counts, where the column and value positions have to agree.
	''' </summary>
	Private strPOLName As String
	Private strPODName As String
	Private dtDummyTaxBillDate As Date
	Private dtTaxPaymentDate As Date
	Private dtTaxRelease As Date
	Private dtCancelCustomsInformationDate As Date
	Private dtReDeclarationDate As Date
	Private dtPreRecordSingleDate As Date
	Private dtSendPreRecordSingleDate As Date
	Private dtSendCIQTickertDate As Date
	Private dtSendBLDate As Date
	Private dtReturenTaxDate As Date
	Private strRemark As String
	Private dtTerminalInDate As Date
	Private dtReceiveBLDate As Date
	Private dtReceiveDate As Date
	Private dtEstimateDeliveryDate As Date
	Private strCarrierNO As String
	''' <summary>
	''' Read with SB_MyVal like the other integer codes, but both SQL builders send it as quoted
	''' text, whereas lRGType goes in bare. Both reset to -1 in ClearData.
	''' </summary>
	Private lRG As Integer
	Private dtSendBLTwoDate As Date
	Private dtETD As Date
	Private dtETA As Date
	Private dtATD As Date
	Private dtATA As Date
	Private dtPODCNTRReturnDate As Date
	Private cBookingQuantity As Decimal
	''' <summary>
	''' Resets to 0 in ClearData, while lChangeBKGFlag next to it resets to -1. A cleared object
	''' saved without edits therefore stores CANCEL=0 and ChangeBKGFlag=-1.
	''' </summary>
	Private lCANCEL As Integer
	Private lChangeBKGFlag As Integer
	''' <summary>
	''' Quoted in both SQL builders like lRG. It is also the only field ClearData resets through its
	''' property instead of by direct assignment.
	''' </summary>
	Private lCauseForCancelBKGFlag As Integer
	Private strRemarkNote As String
	Private lCOOFlag As Integer
	Private dtReceiveBLTwoDate As Date
	Private dtCIQCompleteDate As Date
	Private dtArriveWHDate As Date
	Private dtReturnContainerDate As Date
	Private cDetentionFee As Decimal
	Private cRepairContainer As Decimal
	Private strNote As String
	Private dtSubmitInformationDate As Date
	Private dtSubmitInfoDate As Date
	Private lImExType As Integer
	Private lCon20GPCount As Integer
	Private lCon40GPCount As Integer
	Private lCon20TANKCount As Integer
	Private strPLTCustomerNo As String
	Private strPLTForwarderNo As String
	Private strPLTCustomNo As String
	Private strPLTTruckNo As String
	Private strPLTWareHouseNo As String
	''' <summary>
	''' One of the integer codes whose cleared value is 0. Saving a cleared object therefore stores
	''' AirSeaType 0 next to ImExType -1 and container counts of -1.
	''' </summary>
	Private lAirSeaType As Integer
	Private strZCReMark As String
	Private strTruckWearReMark As String
	Private strCustomReMark As String
	Private strCauseForChangeBKGNote As String
	Private lWorkState As Integer
	Private lIMModelType As Integer
	Private strCarrierNumber As String
	Private strShprNo As String
	Private strConsiGneeNo As String
	Private strCertificateNumber As String
	Private strTransitPort As String
	Private strCustomsNumber As String

	''' <summary>
	''' Every field from here to the end of the list has a line in LoadDataFromDB, GetUpdateSQL,
	''' GetInsertSQL and ClearData. A field added to the class needs all four. In GetInsertSQL it
	''' needs one line in each of the two lists, at the same position.
	''' </summary>
	Private dtMidShippingDate As Date
	Private strmidVesselName As String
	Private strSecondCode As String
	Private strEDICode As String
	Private cTariff As Decimal
	Private cTaxDuty As Decimal
	Private lClearanceType As Integer

	Private strTXDC As String
	Private lCusSpType As Integer

	Private dtRecBillDate As Date
	Private strTempConNote As String
	Private dtSubInMainDate As Date
	Private dtMidArriveDate As Date
	Private dtCusClearDate As Date
	Private strCusDeclaration As String
	''' <summary>
	''' These are stored amounts only: no method here computes cEXTotal or cActTotal from each
	''' other, from the fees or from cUSDAmount. Each changes only through its property, a load, or
	''' ClearData, which sets it to 0.
	''' </summary>
	Private cEXTotal As Decimal
	Private cActTotal As Decimal
	Private strFATName As String
	Private strFATDutyCode As String
	Private lTimeType As Integer
	Private strTruckNote As String
	Private dtDODate As Date
	Private strOriCountryName As String
	Private strOutCountryName As String
	Private strSalesNo As String
	Private strMakingPersonNo As String
	Private strOPNo As String
	Private cYFEE As Decimal
	Private cCIFFee As Decimal
	Private cFOBFee As Decimal

	''''''''''''''''''''''''''''''''''''''''''''''''''
	'' Constructors
	''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Sub New()
		' The base class is constructed before SetDefaultNew runs, so after construction the field
		' values come from ClearData alone.
		MyBase.New()
		
		' Every new object starts as a cleared record: status NEW, key -1.
		Call SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Takes the service only when it reports a connection. Otherwise it returns False, and
	''' G_objService keeps whatever it referred to before.
	''' </summary>
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		' ByRef has no effect on the caller here, because objSvc is never reassigned. The
		' connection is tested only at this moment. LoadFromDB, SaveToDB and Delete test
		' DB_IsConnect again later, while LoadDataFromDB calls the service without that test.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			' On this path the earlier service stays in G_objService. A caller that ignores the
			' False result keeps using whatever reference was there before, or none.
			SetService = False
		End If
	End Function

	''' <summary>
	''' Assigning the status directly bypasses ChangeObjStatus. Setting LOADED makes SaveToDB skip
	''' writing. Setting NEW makes it insert a new row instead of updating the existing one.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' lObjStatus is private, so this setter is the only way LOCKED, or any value other
			' than NEW, LOADED and CHANGED, can get into it. ChangeObjStatus then leaves such a
			' status as it is, and SaveToDB rejects it through its Case Else.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			' Returns the text as it has accumulated. Successful calls never touch it, so a
			' message from an earlier failure can still be present after a later call has returned
			' True.
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' Setting the key does not mark the object changed. The key is still the default for
	''' LoadFromDB, CopyFromDB and Delete, and it selects the row in GetUpdateSQL.
	''' </summary>
	Public Property ReportID() As Integer
		Get
			ReportID = lReportID
		End Get
		Set(ByVal Value As Integer)
			' Assigns without comparing and without calling ChangeObjStatus. Take an object loaded
			' from key 5 and then given ReportID 9: it stays LOADED, so SaveToDB writes nothing.
			' After any other edit it becomes CHANGED, and the next save runs an UPDATE on row 9
			' with all of row 5's values.
			lReportID = Value
		End Set
	End Property
	
	
	''' <summary>
	''' All properties below follow this pattern: the status changes only when the new value
	''' differs. VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
	''' empty field changes nothing.
	''' </summary>
	Public Property WWLNO() As String
		Get
			' Text properties return exactly what was set or loaded. Nothing here trims or limits
			' the value. Loaded text has passed through SB_MyTrim; assigned text has not.
			WWLNO = strWWLNO
		End Get
		Set(ByVal Value As String)
			If strWWLNO <> Value Then
				strWWLNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PONO() As String
		Get
			PONO = strPONO
		End Get
		Set(ByVal Value As String)
			' Assigning the old value back never undoes a change. If PONO goes from "A" to "B",
			' the object becomes CHANGED. Setting "A" again compares unequal to "B", calls
			' ChangeObjStatus once more and leaves the object CHANGED, so SaveToDB still runs an
			' UPDATE.
			If strPONO <> Value Then
				strPONO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ShipmentNO() As String
		Get
			ShipmentNO = strShipmentNO
		End Get
		Set(ByVal Value As String)
			If strShipmentNO <> Value Then
				strShipmentNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DNNO() As String
		Get
			DNNO = strDNNO
		End Get
		Set(ByVal Value As String)
			If strDNNO <> Value Then
				strDNNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Integer codes compare numerically. On a cleared object the value is -1, so assigning -1
	''' changes nothing. Assigning 0 counts as a change and, on a LOADED object, sets CHANGED.
	''' </summary>
	Public Property ShipmentType() As Integer
		Get
			ShipmentType = lShipmentType
		End Get
		Set(ByVal Value As Integer)
			If lShipmentType <> Value Then
				lShipmentType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ShipmentModelType() As Integer
		Get
			ShipmentModelType = lShipmentModelType
		End Get
		Set(ByVal Value As Integer)
			If lShipmentModelType <> Value Then
				lShipmentModelType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BLType() As Integer
		Get
			BLType = lBLType
		End Get
		Set(ByVal Value As Integer)
			If lBLType <> Value Then
				lBLType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property IncotermType() As Integer
		Get
			IncotermType = lIncotermType
		End Get
		Set(ByVal Value As Integer)
			If lIncotermType <> Value Then
				lIncotermType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' The setter compares to the tick, but both SQL builders write only whole seconds. A value
	''' that differs from the stored one by milliseconds marks the object changed, yet the saved row
	''' gets the same seconds as before.
	''' </summary>
	Public Property COONO() As Date
		Get
			COONO = dtCOONO
		End Get
		Set(ByVal Value As Date)
			If dtCOONO <> Value Then
				dtCOONO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Carrier() As String
		Get
			Carrier = strCarrier
		End Get
		Set(ByVal Value As String)
			If strCarrier <> Value Then
				strCarrier = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RGType() As Integer
		Get
			RGType = lRGType
		End Get
		Set(ByVal Value As Integer)
			If lRGType <> Value Then
				lRGType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property POL() As String
		Get
			POL = strPOL
		End Get
		Set(ByVal Value As String)
			If strPOL <> Value Then
				strPOL = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property POD() As String
		Get
			POD = strPOD
		End Get
		Set(ByVal Value As String)
			If strPOD <> Value Then
				strPOD = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RETD() As Date
		Get
			RETD = dtRETD
		End Get
		Set(ByVal Value As Date)
			If dtRETD <> Value Then
				dtRETD = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RETA() As Date
		Get
			RETA = dtRETA
		End Get
		Set(ByVal Value As Date)
			If dtRETA <> Value Then
				dtRETA = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ComodityType() As Integer
		Get
			ComodityType = lComodityType
		End Get
		Set(ByVal Value As Integer)
			If lComodityType <> Value Then
				lComodityType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DGClassfication() As String
		Get
			DGClassfication = strDGClassfication
		End Get
		Set(ByVal Value As String)
			If strDGClassfication <> Value Then
				strDGClassfication = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property UNCode() As String
		Get
			UNCode = strUNCode
		End Get
		Set(ByVal Value As String)
			If strUNCode <> Value Then
				strUNCode = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Decimal equality ignores trailing zeros. Replacing 2.0 with 2.00 is therefore not a change
	''' and leaves the status alone, while going from 2.0 to 2.01 is a change.
	''' </summary>
	Public Property ContainerAmount() As Decimal
		Get
			ContainerAmount = cContainerAmount
		End Get
		Set(ByVal Value As Decimal)
			If cContainerAmount <> Value Then
				cContainerAmount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Quantity() As Decimal
		Get
			Quantity = cQuantity
		End Get
		Set(ByVal Value As Decimal)
			If cQuantity <> Value Then
				cQuantity = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property GW() As Decimal
		Get
			GW = cGW
		End Get
		Set(ByVal Value As Decimal)
			If cGW <> Value Then
				cGW = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property NW() As Decimal
		Get
			NW = cNW
		End Get
		Set(ByVal Value As Decimal)
			If cNW <> Value Then
				cNW = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Volume() As Decimal
		Get
			Volume = cVolume
		End Get
		Set(ByVal Value As Decimal)
			If cVolume <> Value Then
				cVolume = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CargoReadyDate() As Date
		Get
			CargoReadyDate = dtCargoReadyDate
		End Get
		Set(ByVal Value As Date)
			If dtCargoReadyDate <> Value Then
				dtCargoReadyDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveBKGDate() As Date
		Get
			ReceiveBKGDate = dtReceiveBKGDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveBKGDate <> Value Then
				dtReceiveBKGDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Nothing here stamps the current time. On a cleared object InputDate stays at 1900-01-01
	''' until a caller sets it, and is saved with that value.
	''' </summary>
	Public Property InputDate() As Date
		Get
			InputDate = dtInputDate
		End Get
		Set(ByVal Value As Date)
			If dtInputDate <> Value Then
				dtInputDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendBKGDate() As Date
		Get
			SendBKGDate = dtSendBKGDate
		End Get
		Set(ByVal Value As Date)
			If dtSendBKGDate <> Value Then
				dtSendBKGDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BKGDate() As Date
		Get
			BKGDate = dtBKGDate
		End Get
		Set(ByVal Value As Date)
			If dtBKGDate <> Value Then
				dtBKGDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Port() As String
		Get
			Port = strPort
		End Get
		Set(ByVal Value As String)
			If strPort <> Value Then
				strPort = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Lane() As String
		Get
			Lane = strLane
		End Get
		Set(ByVal Value As String)
			If strLane <> Value Then
				strLane = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Vessel() As String
		Get
			Vessel = strVessel
		End Get
		Set(ByVal Value As String)
			If strVessel <> Value Then
				strVessel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Nothing here looks for other rows with the same booking number. Two objects can save the
	''' same value, and only a constraint in the database could refuse the second.
	''' </summary>
	Public Property BookingNO() As String
		Get
			BookingNO = strBookingNO
		End Get
		Set(ByVal Value As String)
			If strBookingNO <> Value Then
				strBookingNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BKGConfirmDate() As Date
		Get
			BKGConfirmDate = dtBKGConfirmDate
		End Get
		Set(ByVal Value As Date)
			If dtBKGConfirmDate <> Value Then
				dtBKGConfirmDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BLNO() As String
		Get
			BLNO = strBLNO
		End Get
		Set(ByVal Value As String)
			If strBLNO <> Value Then
				strBLNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property HBLNO() As String
		Get
			HBLNO = strHBLNO
		End Get
		Set(ByVal Value As String)
			If strHBLNO <> Value Then
				strHBLNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PreAlloCheckFlag() As Date
		Get
			PreAlloCheckFlag = dtPreAlloCheckFlag
		End Get
		Set(ByVal Value As Date)
			If dtPreAlloCheckFlag <> Value Then
				dtPreAlloCheckFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property EstimatedCntrLoadDate() As Date
		Get
			EstimatedCntrLoadDate = dtEstimatedCntrLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtEstimatedCntrLoadDate <> Value Then
				dtEstimatedCntrLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CntrLoadDate() As Date
		Get
			CntrLoadDate = dtCntrLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtCntrLoadDate <> Value Then
				dtCntrLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property USDAmount() As Decimal
		Get
			USDAmount = cUSDAmount
		End Get
		Set(ByVal Value As Decimal)
			If cUSDAmount <> Value Then
				cUSDAmount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property OFPaidFlag() As Integer
		Get
			OFPaidFlag = lOFPaidFlag
		End Get
		Set(ByVal Value As Integer)
			If lOFPaidFlag <> Value Then
				lOFPaidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DGSubmitDate() As Date
		Get
			DGSubmitDate = dtDGSubmitDate
		End Get
		Set(ByVal Value As Date)
			If dtDGSubmitDate <> Value Then
				dtDGSubmitDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveCustomDocDate() As Date
		Get
			ReceiveCustomDocDate = dtReceiveCustomDocDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveCustomDocDate <> Value Then
				dtReceiveCustomDocDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SOCheckDate() As Date
		Get
			SOCheckDate = dtSOCheckDate
		End Get
		Set(ByVal Value As Date)
			If dtSOCheckDate <> Value Then
				dtSOCheckDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExchangeBLDate() As Date
		Get
			ExchangeBLDate = dtExchangeBLDate
		End Get
		Set(ByVal Value As Date)
			If dtExchangeBLDate <> Value Then
				dtExchangeBLDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExchangeEquipmentListDate() As Date
		Get
			ExchangeEquipmentListDate = dtExchangeEquipmentListDate
		End Get
		Set(ByVal Value As Date)
			If dtExchangeEquipmentListDate <> Value Then
				dtExchangeEquipmentListDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property EstimateLoadDate() As Date
		Get
			EstimateLoadDate = dtEstimateLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtEstimateLoadDate <> Value Then
				dtEstimateLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DeliveryPlantDate() As Date
		Get
			DeliveryPlantDate = dtDeliveryPlantDate
		End Get
		Set(ByVal Value As Date)
			If dtDeliveryPlantDate <> Value Then
				dtDeliveryPlantDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ActualLoadDate() As Date
		Get
			ActualLoadDate = dtActualLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtActualLoadDate <> Value Then
				dtActualLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property EnterPortDate() As Date
		Get
			EnterPortDate = dtEnterPortDate
		End Get
		Set(ByVal Value As Date)
			If dtEnterPortDate <> Value Then
				dtEnterPortDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property AcceptDate() As Date
		Get
			AcceptDate = dtAcceptDate
		End Get
		Set(ByVal Value As Date)
			If dtAcceptDate <> Value Then
				dtAcceptDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ContainerLoadDate() As Date
		Get
			ContainerLoadDate = dtContainerLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtContainerLoadDate <> Value Then
				dtContainerLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DamageRemark() As String
		Get
			DamageRemark = strDamageRemark
		End Get
		Set(ByVal Value As String)
			If strDamageRemark <> Value Then
				strDamageRemark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ContraLoadDate() As Date
		Get
			ContraLoadDate = dtContraLoadDate
		End Get
		Set(ByVal Value As Date)
			If dtContraLoadDate <> Value Then
				dtContraLoadDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ContainerNO() As String
		Get
			ContainerNO = strContainerNO
		End Get
		Set(ByVal Value As String)
			If strContainerNO <> Value Then
				strContainerNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveCustomsDocs() As Date
		Get
			ReceiveCustomsDocs = dtReceiveCustomsDocs
		End Get
		Set(ByVal Value As Date)
			If dtReceiveCustomsDocs <> Value Then
				dtReceiveCustomsDocs = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CompleteDocsDate() As Date
		Get
			CompleteDocsDate = dtCompleteDocsDate
		End Get
		Set(ByVal Value As Date)
			If dtCompleteDocsDate <> Value Then
				dtCompleteDocsDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property EstimatedCustomsDeclarationDate() As Date
		Get
			EstimatedCustomsDeclarationDate = dtEstimatedCustomsDeclarationDate
		End Get
		Set(ByVal Value As Date)
			If dtEstimatedCustomsDeclarationDate <> Value Then
				dtEstimatedCustomsDeclarationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendCustomsDocsDate() As Date
		Get
			SendCustomsDocsDate = dtSendCustomsDocsDate
		End Get
		Set(ByVal Value As Date)
			If dtSendCustomsDocsDate <> Value Then
				dtSendCustomsDocsDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendExchangeBLDate() As Date
		Get
			SendExchangeBLDate = dtSendExchangeBLDate
		End Get
		Set(ByVal Value As Date)
			If dtSendExchangeBLDate <> Value Then
				dtSendExchangeBLDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveCustomsdocsDate() As Date
		Get
			ReceiveCustomsdocsDate = dtReceiveCustomsdocsDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveCustomsdocsDate <> Value Then
				dtReceiveCustomsdocsDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BLReceiveDate() As Date
		Get
			BLReceiveDate = dtBLReceiveDate
		End Get
		Set(ByVal Value As Date)
			If dtBLReceiveDate <> Value Then
				dtBLReceiveDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ExchangCICDate() As Date
		Get
			ExchangCICDate = dtExchangCICDate
		End Get
		Set(ByVal Value As Date)
			If dtExchangCICDate <> Value Then
				dtExchangCICDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CompleteCIC() As Date
		Get
			CompleteCIC = dtCompleteCIC
		End Get
		Set(ByVal Value As Date)
			If dtCompleteCIC <> Value Then
				dtCompleteCIC = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SOCheckTwoDate() As Date
		Get
			SOCheckTwoDate = dtSOCheckTwoDate
		End Get
		Set(ByVal Value As Date)
			If dtSOCheckTwoDate <> Value Then
				dtSOCheckTwoDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DocsRemark() As String
		Get
			DocsRemark = strDocsRemark
		End Get
		Set(ByVal Value As String)
			If strDocsRemark <> Value Then
				strDocsRemark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CheckDocsDate() As Date
		Get
			CheckDocsDate = dtCheckDocsDate
		End Get
		Set(ByVal Value As Date)
			If dtCheckDocsDate <> Value Then
				dtCheckDocsDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property QuarantinedeclarationDate() As Date
		Get
			QuarantinedeclarationDate = dtQuarantinedeclarationDate
		End Get
		Set(ByVal Value As Date)
			If dtQuarantinedeclarationDate <> Value Then
				dtQuarantinedeclarationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomsclearanceDate() As Date
		Get
			CustomsclearanceDate = dtCustomsclearanceDate
		End Get
		Set(ByVal Value As Date)
			If dtCustomsclearanceDate <> Value Then
				dtCustomsclearanceDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomsDeclarationDate() As Date
		Get
			CustomsDeclarationDate = dtCustomsDeclarationDate
		End Get
		Set(ByVal Value As Date)
			If dtCustomsDeclarationDate <> Value Then
				dtCustomsDeclarationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property InformCIQDate() As Date
		Get
			InformCIQDate = dtInformCIQDate
		End Get
		Set(ByVal Value As Date)
			If dtInformCIQDate <> Value Then
				dtInformCIQDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' CompleteCIQDate and CIQCompleteDate further down are separate fields with separate columns.
	''' Each keeps its own value, and neither is copied into the other.
	''' </summary>
	Public Property CompleteCIQDate() As Date
		Get
			CompleteCIQDate = dtCompleteCIQDate
		End Get
		Set(ByVal Value As Date)
			If dtCompleteCIQDate <> Value Then
				dtCompleteCIQDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property InformCustomsInspectionDate() As Date
		Get
			InformCustomsInspectionDate = dtInformCustomsInspectionDate
		End Get
		Set(ByVal Value As Date)
			If dtInformCustomsInspectionDate <> Value Then
				dtInformCustomsInspectionDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CompleteCustomsInspectionDate() As Date
		Get
			CompleteCustomsInspectionDate = dtCompleteCustomsInspectionDate
		End Get
		Set(ByVal Value As Date)
			If dtCompleteCustomsInspectionDate <> Value Then
				dtCompleteCustomsInspectionDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CICReleaseDate() As Date
		Get
			CICReleaseDate = dtCICReleaseDate
		End Get
		Set(ByVal Value As Date)
			If dtCICReleaseDate <> Value Then
				dtCICReleaseDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CustomsReleaseDate() As Date
		Get
			CustomsReleaseDate = dtCustomsReleaseDate
		End Get
		Set(ByVal Value As Date)
			If dtCustomsReleaseDate <> Value Then
				dtCustomsReleaseDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SecondCustomsReleaseDate() As Date
		Get
			SecondCustomsReleaseDate = dtSecondCustomsReleaseDate
		End Get
		Set(ByVal Value As Date)
			If dtSecondCustomsReleaseDate <> Value Then
				dtSecondCustomsReleaseDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PreRecordedSingleDeclaration() As String
		Get
			PreRecordedSingleDeclaration = strPreRecordedSingleDeclaration
		End Get
		Set(ByVal Value As String)
			If strPreRecordedSingleDeclaration <> Value Then
				strPreRecordedSingleDeclaration = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property POLName() As String
		Get
			POLName = strPOLName
		End Get
		Set(ByVal Value As String)
			If strPOLName <> Value Then
				strPOLName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PODName() As String
		Get
			PODName = strPODName
		End Get
		Set(ByVal Value As String)
			If strPODName <> Value Then
				strPODName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	Public Property DummyTaxBillDate() As Date
		Get
			DummyTaxBillDate = dtDummyTaxBillDate
		End Get
		Set(ByVal Value As Date)
			If dtDummyTaxBillDate <> Value Then
				dtDummyTaxBillDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TaxPaymentDate() As Date
		Get
			TaxPaymentDate = dtTaxPaymentDate
		End Get
		Set(ByVal Value As Date)
			If dtTaxPaymentDate <> Value Then
				dtTaxPaymentDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TaxRelease() As Date
		Get
			TaxRelease = dtTaxRelease
		End Get
		Set(ByVal Value As Date)
			If dtTaxRelease <> Value Then
				dtTaxRelease = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CancelCustomsInformationDate() As Date
		Get
			CancelCustomsInformationDate = dtCancelCustomsInformationDate
		End Get
		Set(ByVal Value As Date)
			If dtCancelCustomsInformationDate <> Value Then
				dtCancelCustomsInformationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReDeclarationDate() As Date
		Get
			ReDeclarationDate = dtReDeclarationDate
		End Get
		Set(ByVal Value As Date)
			If dtReDeclarationDate <> Value Then
				dtReDeclarationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PreRecordSingleDate() As Date
		Get
			PreRecordSingleDate = dtPreRecordSingleDate
		End Get
		Set(ByVal Value As Date)
			If dtPreRecordSingleDate <> Value Then
				dtPreRecordSingleDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendPreRecordSingleDate() As Date
		Get
			SendPreRecordSingleDate = dtSendPreRecordSingleDate
		End Get
		Set(ByVal Value As Date)
			If dtSendPreRecordSingleDate <> Value Then
				dtSendPreRecordSingleDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendCIQTickertDate() As Date
		Get
			SendCIQTickertDate = dtSendCIQTickertDate
		End Get
		Set(ByVal Value As Date)
			If dtSendCIQTickertDate <> Value Then
				dtSendCIQTickertDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendBLDate() As Date
		Get
			SendBLDate = dtSendBLDate
		End Get
		Set(ByVal Value As Date)
			If dtSendBLDate <> Value Then
				dtSendBLDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReturenTaxDate() As Date
		Get
			ReturenTaxDate = dtReturenTaxDate
		End Get
		Set(ByVal Value As Date)
			If dtReturenTaxDate <> Value Then
				dtReturenTaxDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Remark() As String
		Get
			Remark = strRemark
		End Get
		Set(ByVal Value As String)
			If strRemark <> Value Then
				strRemark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property TerminalInDate() As Date
		Get
			TerminalInDate = dtTerminalInDate
		End Get
		Set(ByVal Value As Date)
			If dtTerminalInDate <> Value Then
				dtTerminalInDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveBLDate() As Date
		Get
			ReceiveBLDate = dtReceiveBLDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveBLDate <> Value Then
				dtReceiveBLDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveDate() As Date
		Get
			ReceiveDate = dtReceiveDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveDate <> Value Then
				dtReceiveDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property EstimateDeliveryDate() As Date
		Get
			EstimateDeliveryDate = dtEstimateDeliveryDate
		End Get
		Set(ByVal Value As Date)
			If dtEstimateDeliveryDate <> Value Then
				dtEstimateDeliveryDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CarrierNO() As String
		Get
			CarrierNO = strCarrierNO
		End Get
		Set(ByVal Value As String)
			If strCarrierNO <> Value Then
				strCarrierNO = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RG() As Integer
		Get
			RG = lRG
		End Get
		Set(ByVal Value As Integer)
			If lRG <> Value Then
				lRG = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SendBLTwoDate() As Date
		Get
			SendBLTwoDate = dtSendBLTwoDate
		End Get
		Set(ByVal Value As Date)
			If dtSendBLTwoDate <> Value Then
				dtSendBLTwoDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Setters check no relation between fields. An ETA earlier than ETD, or an ATA set while ATD
	''' still holds 1900-01-01, is accepted and saved as given.
	''' </summary>
	Public Property ETD() As Date
		Get
			ETD = dtETD
		End Get
		Set(ByVal Value As Date)
			If dtETD <> Value Then
				dtETD = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ETA() As Date
		Get
			ETA = dtETA
		End Get
		Set(ByVal Value As Date)
			If dtETA <> Value Then
				dtETA = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ATD() As Date
		Get
			ATD = dtATD
		End Get
		Set(ByVal Value As Date)
			If dtATD <> Value Then
				dtATD = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ATA() As Date
		Get
			ATA = dtATA
		End Get
		Set(ByVal Value As Date)
			If dtATA <> Value Then
				dtATA = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property PODCNTRReturnDate() As Date
		Get
			PODCNTRReturnDate = dtPODCNTRReturnDate
		End Get
		Set(ByVal Value As Date)
			If dtPODCNTRReturnDate <> Value Then
				dtPODCNTRReturnDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BookingQuantity() As Decimal
		Get
			BookingQuantity = cBookingQuantity
		End Get
		Set(ByVal Value As Decimal)
			If cBookingQuantity <> Value Then
				cBookingQuantity = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CANCEL() As Integer
		Get
			CANCEL = lCANCEL
		End Get
		Set(ByVal Value As Integer)
			If lCANCEL <> Value Then
				lCANCEL = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ChangeBKGFlag() As Integer
		Get
			ChangeBKGFlag = lChangeBKGFlag
		End Get
		Set(ByVal Value As Integer)
			If lChangeBKGFlag <> Value Then
				lChangeBKGFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CauseForCancelBKGFlag() As Integer
		Get
			CauseForCancelBKGFlag = lCauseForCancelBKGFlag
		End Get
		Set(ByVal Value As Integer)
			If lCauseForCancelBKGFlag <> Value Then
				lCauseForCancelBKGFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RemarkNote() As String
		Get
			RemarkNote = strRemarkNote
		End Get
		Set(ByVal Value As String)
			If strRemarkNote <> Value Then
				strRemarkNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property COOFlag() As Integer
		Get
			COOFlag = lCOOFlag
		End Get
		Set(ByVal Value As Integer)
			If lCOOFlag <> Value Then
				lCOOFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReceiveBLTwoDate() As Date
		Get
			ReceiveBLTwoDate = dtReceiveBLTwoDate
		End Get
		Set(ByVal Value As Date)
			If dtReceiveBLTwoDate <> Value Then
				dtReceiveBLTwoDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property CIQCompleteDate() As Date
		Get
			CIQCompleteDate = dtCIQCompleteDate
		End Get
		Set(ByVal Value As Date)
			If dtCIQCompleteDate <> Value Then
				dtCIQCompleteDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ArriveWHDate() As Date
		Get
			ArriveWHDate = dtArriveWHDate
		End Get
		Set(ByVal Value As Date)
			If dtArriveWHDate <> Value Then
				dtArriveWHDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property ReturnContainerDate() As Date
		Get
			ReturnContainerDate = dtReturnContainerDate
		End Get
		Set(ByVal Value As Date)
			If dtReturnContainerDate <> Value Then
				dtReturnContainerDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Amounts are not range-checked here. A negative fee such as -50 is stored, and both SQL
	''' builders write it unquoted as -50.
	''' </summary>
	Public Property DetentionFee() As Decimal
		Get
			DetentionFee = cDetentionFee
		End Get
		Set(ByVal Value As Decimal)
			If cDetentionFee <> Value Then
				cDetentionFee = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property RepairContainer() As Decimal
		Get
			RepairContainer = cRepairContainer
		End Get
		Set(ByVal Value As Decimal)
			If cRepairContainer <> Value Then
				cRepairContainer = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property Note() As String
		Get
			Note = strNote
		End Get
		Set(ByVal Value As String)
			If strNote <> Value Then
				strNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' Separate from SubmitInfoDate below. Each property has its own field and column, and setting
	''' one leaves the other untouched.
	''' </summary>
	Public Property SubmitInformationDate() As Date
		Get
			SubmitInformationDate = dtSubmitInformationDate
		End Get
		Set(ByVal Value As Date)
			If dtSubmitInformationDate <> Value Then
				dtSubmitInformationDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SubmitInfoDate() As Date
		Get
			SubmitInfoDate = dtSubmitInfoDate
		End Get
		Set(ByVal Value As Date)
			If dtSubmitInfoDate <> Value Then
				dtSubmitInfoDate = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Take a LOADED object whose stored count is -1: setting 0 marks it changed. The next save
	''' then rewrites every column from this object, so values that another writer stored in the
	''' same row since the load are replaced as well.
	''' </summary>
	Public Property Con20GPCount() As Integer
		Get
			Con20GPCount = lCon20GPCount
		End Get
		Set(ByVal Value As Integer)
			If lCon20GPCount <> Value Then
				lCon20GPCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Con40GPCount() As Integer
		Get
			Con40GPCount = lCon40GPCount
		End Get
		Set(ByVal Value As Integer)
			If lCon40GPCount <> Value Then
				lCon40GPCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Con20TANKCount() As Integer
		Get
			Con20TANKCount = lCon20TANKCount
		End Get
		Set(ByVal Value As Integer)
			If lCon20TANKCount <> Value Then
				lCon20TANKCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' No length is enforced here, for this or any other text property. A value longer than its
	''' column is checked only when the database runs the statement.
	''' </summary>
	Public Property PLTCustomerNo() As String
		Get
			PLTCustomerNo = strPLTCustomerNo
		End Get
		Set(ByVal Value As String)
			If strPLTCustomerNo <> Value Then
				strPLTCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PLTForwarderNo() As String
		Get
			PLTForwarderNo = strPLTForwarderNo
		End Get
		Set(ByVal Value As String)
			If strPLTForwarderNo <> Value Then
				strPLTForwarderNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PLTCustomNo() As String
		Get
			PLTCustomNo = strPLTCustomNo
		End Get
		Set(ByVal Value As String)
			If strPLTCustomNo <> Value Then
				strPLTCustomNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PLTTruckNo() As String
		Get
			PLTTruckNo = strPLTTruckNo
		End Get
		Set(ByVal Value As String)
			If strPLTTruckNo <> Value Then
				strPLTTruckNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PLTWareHouseNo() As String
		Get
			PLTWareHouseNo = strPLTWareHouseNo
		End Get
		Set(ByVal Value As String)
			If strPLTWareHouseNo <> Value Then
				strPLTWareHouseNo = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ZCReMark() As String
		Get
			ZCReMark = strZCReMark
		End Get
		Set(ByVal Value As String)
			If strZCReMark <> Value Then
				strZCReMark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property TruckWearReMark() As String
		Get
			TruckWearReMark = strTruckWearReMark
		End Get
		Set(ByVal Value As String)
			If strTruckWearReMark <> Value Then
				strTruckWearReMark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property CustomReMark() As String
		Get
			CustomReMark = strCustomReMark
		End Get
		Set(ByVal Value As String)
			If strCustomReMark <> Value Then
				strCustomReMark = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CauseForChangeBKGNote() As String
		Get
			CauseForChangeBKGNote = strCauseForChangeBKGNote
		End Get
		Set(ByVal Value As String)
			If strCauseForChangeBKGNote <> Value Then
				strCauseForChangeBKGNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	''' <summary>
	''' Declared without an access modifier. In a class VB makes such a property Public, so
	''' WorkState, IMModelType and the other unmarked properties below behave like the rest.
	''' </summary>
	Property WorkState() As Integer
		Get
			WorkState = lWorkState
		End Get
		Set(ByVal Value As Integer)
			If lWorkState <> Value Then
				lWorkState = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property IMModelType() As Integer
		Get
			IMModelType = lIMModelType
		End Get
		Set(ByVal Value As Integer)
			If lIMModelType <> Value Then
				lIMModelType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CarrierNumber() As String
		Get
			CarrierNumber = strCarrierNumber
		End Get
		Set(ByVal Value As String)
			If strCarrierNumber <> Value Then
				strCarrierNumber = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ShprNo() As String
		Get
			ShprNo = strShprNo
		End Get
		Set(ByVal Value As String)
			If strShprNo <> Value Then
				strShprNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConsiGneeNo() As String
		Get
			ConsiGneeNo = strConsiGneeNo
		End Get
		Set(ByVal Value As String)
			If strConsiGneeNo <> Value Then
				strConsiGneeNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CertificateNumber() As String
		Get
			CertificateNumber = strCertificateNumber
		End Get
		Set(ByVal Value As String)
			If strCertificateNumber <> Value Then
				strCertificateNumber = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TransitPort() As String
		Get
			TransitPort = strTransitPort
		End Get
		Set(ByVal Value As String)
			If strTransitPort <> Value Then
				strTransitPort = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomsNumber() As String
		Get
			CustomsNumber = strCustomsNumber
		End Get
		Set(ByVal Value As String)
			If strCustomsNumber <> Value Then
				strCustomsNumber = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Property MidShippingDate() As Date
		Get
			MidShippingDate = dtMidShippingDate
		End Get
		Set(ByVal Value As Date)
			If dtMidShippingDate <> Value Then
				dtMidShippingDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property midVesselName() As String
		Get
			midVesselName = strmidVesselName
		End Get
		Set(ByVal Value As String)
			If strmidVesselName <> Value Then
				strmidVesselName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SecondCode() As String
		Get
			SecondCode = strSecondCode
		End Get
		Set(ByVal Value As String)
			If strSecondCode <> Value Then
				strSecondCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property EDICode() As String
		Get
			EDICode = strEDICode
		End Get
		Set(ByVal Value As String)
			If strEDICode <> Value Then
				strEDICode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property Tariff() As Decimal
		Get
			Tariff = cTariff
		End Get
		Set(ByVal Value As Decimal)
			If cTariff <> Value Then
				cTariff = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property TaxDuty() As Decimal
		Get
			TaxDuty = cTaxDuty
		End Get
		Set(ByVal Value As Decimal)
			If cTaxDuty <> Value Then
				cTaxDuty = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property ClearanceType() As Integer
		Get
			ClearanceType = lClearanceType
		End Get
		Set(ByVal Value As Integer)
			If lClearanceType <> Value Then
				lClearanceType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TXDC() As String
		Get
			TXDC = strTXDC
		End Get
		Set(ByVal Value As String)
			If strTXDC <> Value Then
				strTXDC = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CusSpType() As Integer
		Get
			CusSpType = lCusSpType
		End Get
		Set(ByVal Value As Integer)
			If lCusSpType <> Value Then
				lCusSpType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property RecBillDate() As Date
		Get
			RecBillDate = dtRecBillDate
		End Get
		Set(ByVal Value As Date)
			If dtRecBillDate <> Value Then
				dtRecBillDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TempConNote() As String
		Get
			TempConNote = strTempConNote
		End Get
		Set(ByVal Value As String)
			If strTempConNote <> Value Then
				strTempConNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Property SubInMainDate() As Date
		Get
			SubInMainDate = dtSubInMainDate
		End Get
		Set(ByVal Value As Date)
			If dtSubInMainDate <> Value Then
				dtSubInMainDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property MidArriveDate() As Date
		Get
			MidArriveDate = dtMidArriveDate
		End Get
		Set(ByVal Value As Date)
			If dtMidArriveDate <> Value Then
				dtMidArriveDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property CusClearDate() As Date
		Get
			CusClearDate = dtCusClearDate
		End Get
		Set(ByVal Value As Date)
			If dtCusClearDate <> Value Then
				dtCusClearDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CusDeclaration() As String
		Get
			CusDeclaration = strCusDeclaration
		End Get
		Set(ByVal Value As String)
			If strCusDeclaration <> Value Then
				strCusDeclaration = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Property EXTotal() As Decimal
		Get
			EXTotal = cEXTotal
		End Get
		Set(ByVal Value As Decimal)
			If cEXTotal <> Value Then
				cEXTotal = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property ActTotal() As Decimal
		Get
			ActTotal = cActTotal
		End Get
		Set(ByVal Value As Decimal)
			If cActTotal <> Value Then
				cActTotal = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property FATName() As String
		Get
			FATName = strFATName
		End Get
		Set(ByVal Value As String)
			If strFATName <> Value Then
				strFATName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property FATDutyCode() As String
		Get
			FATDutyCode = strFATDutyCode
		End Get
		Set(ByVal Value As String)
			If strFATDutyCode <> Value Then
				strFATDutyCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property TimeType() As Integer
		Get
			TimeType = lTimeType
		End Get
		Set(ByVal Value As Integer)
			If lTimeType <> Value Then
				lTimeType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TruckNote() As String
		Get
			TruckNote = strTruckNote
		End Get
		Set(ByVal Value As String)
			If strTruckNote <> Value Then
				strTruckNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property DODate() As Date
		Get
			DODate = dtDODate
		End Get
		Set(ByVal Value As Date)
			If dtDODate <> Value Then
				dtDODate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property OriCountryName() As String
		Get
			OriCountryName = strOriCountryName
		End Get
		Set(ByVal Value As String)
			If strOriCountryName <> Value Then
				strOriCountryName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property OutCountryName() As String
		Get
			OutCountryName = strOutCountryName
		End Get
		Set(ByVal Value As String)
			If strOutCountryName <> Value Then
				strOutCountryName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property SalesNo() As String
		Get
			SalesNo = strSalesNo
		End Get
		Set(ByVal Value As String)
			If strSalesNo <> Value Then
				strSalesNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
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
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property YFEE() As Decimal
		Get
			YFEE = cYFEE
		End Get
		Set(ByVal Value As Decimal)
			If cYFEE <> Value Then
				cYFEE = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property CIFFee() As Decimal
		Get
			CIFFee = cCIFFee
		End Get
		Set(ByVal Value As Decimal)
			If cCIFFee <> Value Then
				cCIFFee = Value
				Call ChangeObjStatus()

			End If
		End Set
	End Property

	Public Property FOBFee() As Decimal
		Get
			FOBFee = cFOBFee
		End Get
		Set(ByVal Value As Decimal)
			If cFOBFee <> Value Then
				cFOBFee = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''''''''''''''''''''''''''''''''''''''''''''''''''
	'' 在默认情况下，获取和设置数据库的值，其中的 lKey 参数
	'' 通常指下面这个函数所在的类的默认属性
	''''''''''''''''''''''''''''''''''''''''''''''''''
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Reads one row into this object. A negative key falls back to the current ReportID. A
		' fresh object has -1 there, so a call with no argument returns False without touching the
		' object or the error text. Key 0 passes the check and is queried. On success the key is
		' stored and the status becomes LOADED. On any later failure the object is cleared.
		On Error GoTo L1

		'-- if lKey <0   then lKey = ***   --
		If lKey < 0 Then
			' An explicit key wins over the current ReportID. LoadFromDB(7) on an object that
			' holds key 3 replaces its contents with row 7, leaves key 7 and status LOADED, and
			' discards any unsaved edits.
			lKey = lReportID
		End If

		'-- check (lKey>0 == OK)
		If lKey < 0 Then Return False

		LoadFromDB = False
		' An exception from this test, or from anything below such as a failing service call, also
		' ends in L1 through On Error.
		If G_objService.DB_IsConnect Then
			' LoadDataFromDB assigns the fields directly, bypassing the setters, so the status
			' stays untouched until it is set to LOADED below.
			If LoadDataFromDB(lKey) Then
				lReportID = lKey
				LoadFromDB = True
			Else
				' Taken both when no row has this key and when reading the row fails. The two
				' cases differ only in whether LoadDataFromDB appended error text.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		'-- set objstatus --
		lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
		' Leaves before L1, which would otherwise clear the freshly loaded fields.
		Exit Function

L1:
		' Clearing matters here because LoadDataFromDB may already have overwritten some fields
		' before it failed. The reset leaves an empty NEW record with key -1 rather than a mix of
		' two records.
		Call ClearData(False)
		' ClearData does not touch strErrorMsg, so the text gathered so far survives the reset,
		' and ErrorToString is appended after it.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	'复制数据库的数据，其中的 lKey 参数 *****************
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'-- if lKey <0   then lKey = ***   --
		If lKey < 0 Then
			' Turns this object into an unsaved copy of the row with the given key, defaulting to
			' the current ReportID. When that key is already loaded here and the status is LOADED
			' (nothing edited since the load or last save), the values in memory are reused
			' without reading the database. Otherwise the row is read again through LoadFromDB.
			lKey = lReportID
		End If

		'-- check (lKey>0 == OK)
		If lKey < 0 Then
			' The key is still negative after the fallback. This returns False without touching
			' the object or the error text.
			Return False
		ElseIf (lKey = lReportID) And (lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED) Then
			'-- 已经处于需要复制的数据的状态（从另一个一样的对象复制）
			lReportID = -1
			' Fields keep their values; only the key and status change. An object loaded from key
			' 42 and not edited gets key -1 and status NEW from CopyFromDB() without a database
			' read. The same object after an edit is CHANGED, so it reloads row 42 and the edit is
			' lost.
			lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW
		ElseIf Me.LoadFromDB(lKey) Then
			'-- 设置成新增状态，需要重新设置关键数据 *******************
			lReportID = -1
			'-- set objstatus --
			lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW
		Else
			' LoadFromDB has already cleared the object and added to the error text.
			Return False
		End If
		' Both copy paths end here with status NEW and lReportID -1, so the next SaveToDB inserts a
		' fresh row and takes its new key.
		Return True
	End Function
	
	''' <summary>
	''' The write depends on the status. NEW inserts and takes the returned key. CHANGED updates the
	''' row with lReportID. LOADED writes nothing and returns True. Anything else fails. On success
	''' the status becomes LOADED. A failure never clears the fields, so the caller can retry.
	''' </summary>
	Public Function SaveToDB() As Boolean

		On Error GoTo L1
		' Tested before the status, so even a LOADED object that needs no write returns False
		' while the service reports no connection.
		If G_objService.DB_IsConnect Then
			Dim strSQLExec As String
			' Each branch either sets SaveToDB to True or jumps to L1. A False return therefore
			' always passes through L1 and appends to strErrorMsg.
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW
					'-- 如果是新增出来的对象，进行新增操作 ----------------
					If strWWLNO.Length() = 0 Then
					' A flow number is generated only when WWLNO is empty, so a copy made with
					' CopyFromDB keeps the source record's WWLNO. If the insert then fails, the
					' generated number stays in the field and a retry reuses it.
					strWWLNO = G_objService.FL_GenerateFlowNo(20, "")
					End If
					' Built after WWLNO is filled, so a generated number becomes part of the
					' inserted row.
					strSQLExec = GetInsertSQL()
					' Only a returned key above 0 counts as success. On failure the status stays
					' NEW, so the next SaveToDB tries the insert again.
					lReportID = G_objService.DB_GetInsertID(strSQLExec, False)
					' The returned value overwrites lReportID before it is tested. A result of 0
					' leaves the object NEW with key 0 rather than -1. An exception inside
					' DB_GetInsertID leaves the earlier key in place.
					If lReportID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
						SaveToDB = True
					Else
						' This fixed text, like the ones in the other branches, replaces whatever
						' strErrorMsg held, and L1 then appends ErrorToString to it.
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If

				Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
					'-- 如果是已经更新的对象，进行更新操作 ----------------
					strSQLExec = GetUpdateSQL()
					' The object returns to LOADED only after the update reports success. On
					' failure it stays CHANGED and can be saved again.
					If G_objService.DB_ExecUpdateSQL(strSQLExec, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If

					'-- 如果是已经和数据库同步 ----------------
				Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
					' No SQL is built or sent, so for a LOADED object the call comes down to the
					' connection test.
					SaveToDB = True
				' LOCKED ends up here, so a locked object can never be saved, although its setters
				' still accept new values.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select

		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Every successful branch reaches this line, which keeps them away from L1.
		Exit Function

L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	'删除数据库的数据，其中的 lKey 参数 *****************
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		' Deletes the row with the given key, or with this object's ReportID when no key is given.
		' The row is loaded first, so a missing row returns False before any DELETE runs. That
		' load overwrites this object's fields with the stored row, even when the key belongs to
		' another record, and the key and status follow it, so the fields always belong to the key
		' held if the DELETE fails. On success the object is cleared to an empty NEW record.
		On Error GoTo L1

		'-- if lKey <0   then lKey = ***   --
		If lKey < 0 Then
			' The same fallback as LoadFromDB: Delete() on a new or cleared object has key -1 and
			' stops at the check below.
			lKey = lReportID
		End If

		'-- check (lKey>0 == OK)
		If lKey < 0 Then
			' Unlike the matching exit in LoadFromDB, this early exit sets an error text. It
			' leaves the fields, key and status untouched.
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		' Called directly rather than through LoadFromDB, so nothing checks the connection first
		' and a failure does not clear the object. A False here returns with the old key and
		' status, although the fields may already hold part of the requested row.
		If Not LoadDataFromDB(lKey) Then
			' Replaces any text LoadDataFromDB appended a moment earlier with a fixed message.
			strErrorMsg = "LoadDataFromDB错误!"
			Return False
		End If
		lReportID = lKey
		lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED

		' Tested only after the row has been read through the same service.
		If G_objService.DB_IsConnect Then
			Dim strDelSQL As String
			' lKey is an Integer and not negative here, so only digits are appended; key 42 gives
			' "Where ReportID= 42".
			strDelSQL = "Delete From SvcReport Where ReportID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strDelSQL, False) Then
				' ClearData below sets NEW again, together with key -1 and the cleared field
				' values.
				lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			Delete = True
		Else
			' Reached only if the service stops reporting a connection between the read and this
			' test. The fields then hold the row just read, with its key and status LOADED.
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' After a successful delete the status is NEW and the key -1. A later SaveToDB would
		' therefore insert the cleared values as a new row rather than touch the deleted one.
		Call ClearData(False)
		Exit Function

L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function
	
	''' <summary>
	''' Copies the row with this key into the fields and does nothing else: neither lReportID nor
	''' the status changes, so callers must set both. When no row matches, it returns False with no
	''' error text. Columns are read one at a time. An error partway leaves the earlier fields
	''' holding the new row and the later ones their old values.
	''' </summary>
	Public Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		
		' Declared without New, so it stays Nothing until DB_ExecSelectSQL returns. That is why L0
		' tests for Nothing before closing.
		Dim rs_Temp As ADODB.Recordset
        ' lKey is an Integer, so the query text gets only digits and an optional minus sign.
        rs_Temp = G_objService.DB_ExecSelectSQL("Select * From SvcReport Where ReportID= " & lKey, False)
		' If the service returns no recordset, reading EOF raises an error that L0 handles. Only
		' the current record is read, so if several rows matched, the fields come from the one the
		' recordset is positioned on first.
		If (rs_Temp.EOF) Then
			rs_Temp.Close()
			Return False
		End If

		' Set before the reads so that the success path returns True. Any error sends control to
		' L0, which returns False instead.
		LoadDataFromDB = True
		' Text columns go through SB_MyTrim, numbers through SB_MyVal and dates through DB_MyDate.
		' Each column name must exist in the result: ADO raises an error for an unknown field
		' name, and the handler then returns False.
		strWWLNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("WWLNO").Value)
		strPONO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PONO").Value)
		strShipmentNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ShipmentNO").Value)
		strDNNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("DNNO").Value)
		' Under Option Strict Off the SB_MyVal result is converted implicitly to the Integer
		' field. A value that does not fit raises an overflow, which L0 turns into a False return.
		lShipmentType = G_objService.SB_MyVal(rs_Temp.Fields.Item("ShipmentType").Value)
		lShipmentModelType = G_objService.SB_MyVal(rs_Temp.Fields.Item("ShipmentModelType").Value)
		lBLType = G_objService.SB_MyVal(rs_Temp.Fields.Item("BLType").Value)
		lIncotermType = G_objService.SB_MyVal(rs_Temp.Fields.Item("IncotermType").Value)
		dtCOONO = G_objService.DB_MyDate(rs_Temp.Fields.Item("COONO").Value)
		strCarrier = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Carrier").Value)
		lRGType = G_objService.SB_MyVal(rs_Temp.Fields.Item("RGType").Value)
		strPOL = G_objService.SB_MyTrim(rs_Temp.Fields.Item("POL").Value)
		strPOD = G_objService.SB_MyTrim(rs_Temp.Fields.Item("POD").Value)
		dtRETD = G_objService.DB_MyDate(rs_Temp.Fields.Item("RETD").Value)
		dtRETA = G_objService.DB_MyDate(rs_Temp.Fields.Item("RETA").Value)
		lComodityType = G_objService.SB_MyVal(rs_Temp.Fields.Item("ComodityType").Value)
		strDGClassfication = G_objService.SB_MyTrim(rs_Temp.Fields.Item("DGClassfication").Value)
		strUNCode = G_objService.SB_MyTrim(rs_Temp.Fields.Item("UNCode").Value)
		strContainerType = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ContainerType").Value)
		cContainerAmount = G_objService.SB_MyVal(rs_Temp.Fields.Item("ContainerAmount").Value)
		cQuantity = G_objService.SB_MyVal(rs_Temp.Fields.Item("Quantity").Value)
		cGW = G_objService.SB_MyVal(rs_Temp.Fields.Item("GW").Value)
		cNW = G_objService.SB_MyVal(rs_Temp.Fields.Item("NW").Value)
		cVolume = G_objService.SB_MyVal(rs_Temp.Fields.Item("Volume").Value)
		dtCargoReadyDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CargoReadyDate").Value)
		dtReceiveBKGDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveBKGDate").Value)
		dtInputDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("InputDate").Value)
		dtSendBKGDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendBKGDate").Value)
		dtBKGDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("BKGDate").Value)
		strPort = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Port").Value)
		strLane = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Lane").Value)
		strVessel = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Vessel").Value)
		strBookingNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("BookingNO").Value)
		dtBKGConfirmDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("BKGConfirmDate").Value)
		strBLNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("BLNO").Value)
		strHBLNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("HBLNO").Value)
		dtPreAlloCheckFlag = G_objService.DB_MyDate(rs_Temp.Fields.Item("PreAlloCheckFlag").Value)
		dtEstimatedCntrLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("EstimatedCntrLoadDate").Value)
		dtCntrLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CntrLoadDate").Value)
		cUSDAmount = G_objService.SB_MyVal(rs_Temp.Fields.Item("USDAmount").Value)
		lOFPaidFlag = G_objService.SB_MyVal(rs_Temp.Fields.Item("OFPaidFlag").Value)
		dtDGSubmitDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("DGSubmitDate").Value)
		dtReceiveCustomDocDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveCustomDocDate").Value)
		dtSOCheckDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SOCheckDate").Value)
		dtExchangeBLDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ExchangeBLDate").Value)
		dtExchangeEquipmentListDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ExchangeEquipmentListDate").Value)
		dtEstimateLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("EstimateLoadDate").Value)
		dtDeliveryPlantDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("DeliveryPlantDate").Value)
		dtActualLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ActualLoadDate").Value)
		dtEnterPortDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("EnterPortDate").Value)
		dtAcceptDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("AcceptDate").Value)
		dtContainerLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ContainerLoadDate").Value)
		strDamageRemark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("DamageRemark").Value)
		dtContraLoadDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ContraLoadDate").Value)
		strContainerNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ContainerNO").Value)
		dtReceiveCustomsDocs = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveCustomsDocs").Value)
		dtCompleteDocsDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CompleteDocsDate").Value)
		dtEstimatedCustomsDeclarationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("EstimatedCustomsDeclarationDate").Value)
		dtSendCustomsDocsDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendCustomsDocsDate").Value)
		dtSendExchangeBLDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendExchangeBLDate").Value)
		dtReceiveCustomsdocsDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveCustomsdocsDate").Value)
		dtBLReceiveDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("BLReceiveDate").Value)
		dtExchangCICDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ExchangCICDate").Value)
		dtCompleteCIC = G_objService.DB_MyDate(rs_Temp.Fields.Item("CompleteCIC").Value)
		dtSOCheckTwoDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SOCheckTwoDate").Value)
		strDocsRemark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("DocsRemark").Value)
		dtCheckDocsDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CheckDocsDate").Value)
		dtQuarantinedeclarationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("QuarantinedeclarationDate").Value)
		dtCustomsclearanceDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CustomsclearanceDate").Value)
		dtCustomsDeclarationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CustomsDeclarationDate").Value)
		dtInformCIQDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("InformCIQDate").Value)
		dtCompleteCIQDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CompleteCIQDate").Value)
		dtInformCustomsInspectionDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("InformCustomsInspectionDate").Value)
		dtCompleteCustomsInspectionDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CompleteCustomsInspectionDate").Value)
		dtCICReleaseDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CICReleaseDate").Value)
		dtCustomsReleaseDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CustomsReleaseDate").Value)
		dtSecondCustomsReleaseDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SecondCustomsReleaseDate").Value)
		strPreRecordedSingleDeclaration = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PreRecordedSingleDeclaration").Value)
		dtDummyTaxBillDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("DummyTaxBillDate").Value)
		dtTaxPaymentDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("TaxPaymentDate").Value)
		dtTaxRelease = G_objService.DB_MyDate(rs_Temp.Fields.Item("TaxRelease").Value)
		dtCancelCustomsInformationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CancelCustomsInformationDate").Value)
		dtReDeclarationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReDeclarationDate").Value)
		dtPreRecordSingleDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("PreRecordSingleDate").Value)
		dtSendPreRecordSingleDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendPreRecordSingleDate").Value)
		dtSendCIQTickertDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendCIQTickertDate").Value)
		dtSendBLDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendBLDate").Value)
		dtReturenTaxDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReturenTaxDate").Value)
		strRemark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Remark").Value)
		dtTerminalInDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("TerminalInDate").Value)
		dtReceiveBLDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveBLDate").Value)
		dtReceiveDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveDate").Value)
		dtEstimateDeliveryDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("EstimateDeliveryDate").Value)
		strCarrierNO = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CarrierNO").Value)
		lRG = G_objService.SB_MyVal(rs_Temp.Fields.Item("RG").Value)
		dtSendBLTwoDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SendBLTwoDate").Value)
		dtETD = G_objService.DB_MyDate(rs_Temp.Fields.Item("ETD").Value)
		dtETA = G_objService.DB_MyDate(rs_Temp.Fields.Item("ETA").Value)
		dtATD = G_objService.DB_MyDate(rs_Temp.Fields.Item("ATD").Value)
		dtATA = G_objService.DB_MyDate(rs_Temp.Fields.Item("ATA").Value)
		dtPODCNTRReturnDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("PODCNTRReturnDate").Value)
		cBookingQuantity = G_objService.SB_MyVal(rs_Temp.Fields.Item("BookingQuantity").Value)
		lCANCEL = G_objService.SB_MyVal(rs_Temp.Fields.Item("CANCEL").Value)
		lChangeBKGFlag = G_objService.SB_MyVal(rs_Temp.Fields.Item("ChangeBKGFlag").Value)
		lCauseForCancelBKGFlag = G_objService.SB_MyVal(rs_Temp.Fields.Item("CauseForCancelBKGFlag").Value)
		strRemarkNote = G_objService.SB_MyTrim(rs_Temp.Fields.Item("RemarkNote").Value)
		lCOOFlag = G_objService.SB_MyVal(rs_Temp.Fields.Item("COOFlag").Value)
		dtReceiveBLTwoDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReceiveBLTwoDate").Value)
		dtCIQCompleteDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CIQCompleteDate").Value)
		dtArriveWHDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ArriveWHDate").Value)
		dtReturnContainerDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("ReturnContainerDate").Value)
		cDetentionFee = G_objService.SB_MyVal(rs_Temp.Fields.Item("DetentionFee").Value)
		cRepairContainer = G_objService.SB_MyVal(rs_Temp.Fields.Item("RepairContainer").Value)
		strNote = G_objService.SB_MyTrim(rs_Temp.Fields.Item("Note").Value)
		dtSubmitInformationDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SubmitInformationDate").Value)
		dtSubmitInfoDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SubmitInfoDate").Value)
		lImExType = G_objService.SB_MyVal(rs_Temp.Fields.Item("ImExType").Value)
		lCon20GPCount = G_objService.SB_MyVal(rs_Temp.Fields.Item("Con20GPCount").Value)
		lCon40GPCount = G_objService.SB_MyVal(rs_Temp.Fields.Item("Con40GPCount").Value)
		lCon20TANKCount = G_objService.SB_MyVal(rs_Temp.Fields.Item("Con20TANKCount").Value)
		strPLTCustomerNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PLTCustomerNo").Value)
		strPLTForwarderNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PLTForwarderNo").Value)
		strPLTCustomNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PLTCustomNo").Value)
		strPLTTruckNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PLTTruckNo").Value)
		strPLTWareHouseNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PLTWareHouseNo").Value)
		lAirSeaType = G_objService.SB_MyVal(rs_Temp.Fields.Item("AirSeaType").Value)
		strZCReMark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ZCReMark").Value)
		strTruckWearReMark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("TruckWearReMark").Value)
		strCustomReMark = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CustomReMark").Value)
		strCauseForChangeBKGNote = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CauseForChangeBKGNote").Value)
		lWorkState = G_objService.SB_MyVal(rs_Temp.Fields.Item("WorkState").Value)
		lIMModelType = G_objService.SB_MyVal(rs_Temp.Fields.Item("IMModelType").Value)
		strCarrierNumber = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CarrierNumber").Value)
		strShprNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ShprNo").Value)
		strConsiGneeNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("ConsiGneeNo").Value)
		strCertificateNumber = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CertificateNumber").Value)
		strTransitPort = G_objService.SB_MyTrim(rs_Temp.Fields.Item("TransitPort").Value)
		strCustomsNumber = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CustomsNumber").Value)

		dtMidShippingDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("MidShippingDate").Value)
		strmidVesselName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("midVesselName").Value)
		strSecondCode = G_objService.SB_MyTrim(rs_Temp.Fields.Item("SecondCode").Value)
		strEDICode = G_objService.SB_MyTrim(rs_Temp.Fields.Item("EDICode").Value)
		cTariff = G_objService.SB_MyVal(rs_Temp.Fields.Item("Tariff").Value)
		cTaxDuty = G_objService.SB_MyVal(rs_Temp.Fields.Item("TaxDuty").Value)
		lClearanceType = G_objService.SB_MyVal(rs_Temp.Fields.Item("ClearanceType").Value)

		' Read after the mid-shipping block, the same late place these two columns have in both
		' SQL builders.
		strPOLName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("POLName").Value)
		strPODName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("PODName").Value)
		strTXDC = G_objService.SB_MyTrim(rs_Temp.Fields.Item("TXDC").Value)
		lCusSpType = G_objService.SB_MyVal(rs_Temp.Fields.Item("CusSpType").Value)

		dtRecBillDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("RecBillDate").Value)
		strTempConNote = G_objService.SB_MyTrim(rs_Temp.Fields.Item("TempConNote").Value)
		dtSubInMainDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("SubInMainDate").Value)
		dtMidArriveDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("MidArriveDate").Value)
		dtCusClearDate = G_objService.DB_MyDate(rs_Temp.Fields.Item("CusClearDate").Value)
		strCusDeclaration = G_objService.SB_MyTrim(rs_Temp.Fields.Item("CusDeclaration").Value)

		cEXTotal = G_objService.SB_MyVal(rs_Temp.Fields.Item("EXTotal").Value)
		cActTotal = G_objService.SB_MyVal(rs_Temp.Fields.Item("ActTotal").Value)
		strFATName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("FATName").Value)
		strFATDutyCode = G_objService.SB_MyTrim(rs_Temp.Fields.Item("FATDutyCode").Value)
		lTimeType = G_objService.SB_MyVal(rs_Temp.Fields.Item("TimeType").Value)

		strTruckNote = G_objService.SB_MyTrim(rs_Temp.Fields.Item("TruckNote").Value)
		dtDODate = G_objService.DB_MyDate(rs_Temp.Fields.Item("DODate").Value)
		strOriCountryName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("OriCountryName").Value)
		strOutCountryName = G_objService.SB_MyTrim(rs_Temp.Fields.Item("OutCountryName").Value)

		strSalesNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("SalesNo").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("MakingPersonNo").Value)
		strOPNo = G_objService.SB_MyTrim(rs_Temp.Fields.Item("OPNo").Value)

		cYFEE = G_objService.SB_MyVal(rs_Temp.Fields.Item("YFEE").Value)
		cCIFFee = G_objService.SB_MyVal(rs_Temp.Fields.Item("CIFFee").Value)
		cFOBFee = G_objService.SB_MyVal(rs_Temp.Fields.Item("FOBFee").Value)

		' Closed here on success. L0 closes it on failure.
		rs_Temp.Close()
		Exit Function

L0:
		' Appends the text of the error that stopped the reads, whether it came from ADO or from a
		' conversion.
		strErrorMsg = strErrorMsg & ErrorToString()
		' AndAlso short-circuits, so State is read only when a recordset exists, and a recordset
		' that is already closed is not closed again.
		If Not rs_Temp Is Nothing AndAlso rs_Temp.State = ADODB.ObjectStateEnum.adStateOpen Then rs_Temp.Close()
		Return False
	End Function
	
	''' <summary>
	''' Builds an UPDATE that rewrites every column except ReportID. Text goes through
	''' SB_FormatSQLString inside single quotes. Dates are written as quoted 'yyyy-MM-dd HH:mm:ss',
	''' so the cleared value 1900-01-01 becomes '1900-01-01 00:00:00'. Numbers go in unquoted. The
	''' SET list has no trailing comma: FOBFee comes last and ends with a space, so a column added
	''' after it needs a comma on the FOBFee line.
	''' </summary>
	Public Function GetUpdateSQL() As String
		Dim strSQL As String
		' The statement is built in one pass by concatenation with no parameters, so each value's
		' text form is exactly what the database receives.
		strSQL = "Update SvcReport Set "
		' Text goes between single quotes after SB_FormatSQLString, the only processing text gets
		' here.
		strSQL = strSQL & "WWLNO ='" & G_objService.SB_FormatSQLString(strWWLNO) & "',"
		strSQL = strSQL & "PONO ='" & G_objService.SB_FormatSQLString(strPONO) & "',"
		strSQL = strSQL & "ShipmentNO ='" & G_objService.SB_FormatSQLString(strShipmentNO) & "',"
		strSQL = strSQL & "DNNO ='" & G_objService.SB_FormatSQLString(strDNNO) & "',"
		' Integer codes are concatenated bare, so the cleared value -1 appears as ShipmentType
		' =-1.
		strSQL = strSQL & "ShipmentType =" & lShipmentType & ","
		strSQL = strSQL & "ShipmentModelType =" & lShipmentModelType & ","
		strSQL = strSQL & "BLType =" & lBLType & ","
		strSQL = strSQL & "IncotermType =" & lIncotermType & ","
		' HH is the 24-hour hour. A cleared date is stored as '1900-01-01 00:00:00', never as
		' NULL.
		strSQL = strSQL & "COONO ='" & Format(dtCOONO, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "Carrier ='" & G_objService.SB_FormatSQLString(strCarrier) & "',"
		strSQL = strSQL & "RGType =" & lRGType & ","
		strSQL = strSQL & "POL ='" & G_objService.SB_FormatSQLString(strPOL) & "',"
		strSQL = strSQL & "POD ='" & G_objService.SB_FormatSQLString(strPOD) & "',"
		strSQL = strSQL & "RETD ='" & Format(dtRETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "RETA ='" & Format(dtRETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ComodityType =" & lComodityType & ","
		strSQL = strSQL & "DGClassfication ='" & G_objService.SB_FormatSQLString(strDGClassfication) & "',"
		strSQL = strSQL & "UNCode ='" & G_objService.SB_FormatSQLString(strUNCode) & "',"
		strSQL = strSQL & "ContainerType ='" & G_objService.SB_FormatSQLString(strContainerType) & "',"
		' Decimal amounts are bare too: the 0 from ClearData gives ContainerAmount =0.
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
		' There are two spaces before the equals sign here, which SQL treats like one.
		strSQL = strSQL & "PreAlloCheckFlag  ='" & Format(dtPreAlloCheckFlag, "yyyy-MM-dd HH:mm:ss") & "',"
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
		' RG is sent as quoted text, unlike most integer columns, so -1 becomes '-1'.
		strSQL = strSQL & "RG ='" & lRG & "',"
		strSQL = strSQL & "SendBLTwoDate ='" & Format(dtSendBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ETD ='" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ETA ='" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ATD ='" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ATA ='" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "PODCNTRReturnDate ='" & Format(dtPODCNTRReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "BookingQuantity =" & cBookingQuantity & ","
		strSQL = strSQL & "CANCEL =" & lCANCEL & ","
		strSQL = strSQL & "ChangeBKGFlag =" & lChangeBKGFlag & ","
		' Sent quoted like RG, so 0 becomes '0'.
		strSQL = strSQL & "CauseForCancelBKGFlag ='" & lCauseForCancelBKGFlag & "',"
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
		strSQL = strSQL & "SubmitInfoDate ='" & Format(dtSubmitInfoDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ImExType =" & lImExType & ","
		strSQL = strSQL & "Con20GPCount =" & lCon20GPCount & ","
		strSQL = strSQL & "Con40GPCount =" & lCon40GPCount & ","
		strSQL = strSQL & "Con20TANKCount =" & lCon20TANKCount & ","
		strSQL = strSQL & "PLTCustomerNo ='" & G_objService.SB_FormatSQLString(strPLTCustomerNo) & "',"
		strSQL = strSQL & "PLTForwarderNo ='" & G_objService.SB_FormatSQLString(strPLTForwarderNo) & "',"
		strSQL = strSQL & "PLTCustomNo ='" & G_objService.SB_FormatSQLString(strPLTCustomNo) & "',"
		strSQL = strSQL & "PLTTruckNo ='" & G_objService.SB_FormatSQLString(strPLTTruckNo) & "',"
		strSQL = strSQL & "PLTWareHouseNo ='" & G_objService.SB_FormatSQLString(strPLTWareHouseNo) & "',"
		strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
		strSQL = strSQL & "ZCReMark ='" & G_objService.SB_FormatSQLString(strZCReMark) & "',"
		strSQL = strSQL & "TruckWearReMark ='" & G_objService.SB_FormatSQLString(strTruckWearReMark) & "',"
		strSQL = strSQL & "CustomReMark ='" & G_objService.SB_FormatSQLString(strCustomReMark) & "',"
		strSQL = strSQL & "CauseForChangeBKGNote ='" & G_objService.SB_FormatSQLString(strCauseForChangeBKGNote) & "',"
		' From WorkState on, the spacing around the equals sign varies, which does not change the
		' statement.
		strSQL = strSQL & "WorkState = " & lWorkState & ","
		strSQL = strSQL & "CarrierNumber = '" & G_objService.SB_FormatSQLString(strCarrierNumber) & "',"
		strSQL = strSQL & "ShprNo = '" & G_objService.SB_FormatSQLString(strShprNo) & "',"
		strSQL = strSQL & "ConsiGneeNo = '" & G_objService.SB_FormatSQLString(strConsiGneeNo) & "',"
		strSQL = strSQL & "CertificateNumber = '" & G_objService.SB_FormatSQLString(strCertificateNumber) & "',"
		strSQL = strSQL & "TransitPort = '" & G_objService.SB_FormatSQLString(strTransitPort) & "',"
		strSQL = strSQL & "CustomsNumber = '" & G_objService.SB_FormatSQLString(strCustomsNumber) & "',"

		' IMModelType follows CustomsNumber here and in GetInsertSQL, although its field is
		' declared before strCarrierNumber.
		strSQL = strSQL & "IMModelType =" & lIMModelType & ","


		strSQL = strSQL & "MidShippingDate='" & Format(dtMidShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' Reads through the property, which returns strmidVesselName, the same value the insert
		' uses.
		strSQL = strSQL & "midVesselName='" & G_objService.SB_FormatSQLString(midVesselName) & "',"
		strSQL = strSQL & "SecondCode='" & G_objService.SB_FormatSQLString(strSecondCode) & "',"
		strSQL = strSQL & "EDICode='" & G_objService.SB_FormatSQLString(strEDICode) & "',"
		strSQL = strSQL & "Tariff=" & cTariff & ","
		' Reads through the property, which returns cTaxDuty, the same value the insert uses.
		strSQL = strSQL & "TaxDuty=" & TaxDuty & ","
		strSQL = strSQL & "ClearanceType=" & lClearanceType & ","
		strSQL = strSQL & "POLName='" & G_objService.SB_FormatSQLString(strPOLName) & "',"
		strSQL = strSQL & "PODName='" & G_objService.SB_FormatSQLString(strPODName) & "',"
		strSQL = strSQL & "TXDC='" & G_objService.SB_FormatSQLString(strTXDC) & "',"
		strSQL = strSQL & "CusSpType=" & lCusSpType & ","
		strSQL = strSQL & "RecBillDate='" & Format(dtRecBillDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "TempConNote='" & G_objService.SB_FormatSQLString(strTempConNote) & "',"
		strSQL = strSQL & "SubInMainDate='" & Format(dtSubInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MidArriveDate='" & Format(dtMidArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CusClearDate='" & Format(dtCusClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "CusDeclaration='" & G_objService.SB_FormatSQLString(strCusDeclaration) & "',"

		strSQL = strSQL & "EXTotal=" & cEXTotal & ","
		strSQL = strSQL & "ActTotal=" & cActTotal & ","
		strSQL = strSQL & "FATName='" & G_objService.SB_FormatSQLString(strFATName) & "',"
		strSQL = strSQL & "FATDutyCode='" & G_objService.SB_FormatSQLString(strFATDutyCode) & "',"
		strSQL = strSQL & "TimeType=" & lTimeType & ","

		strSQL = strSQL & "TruckNote='" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
		strSQL = strSQL & "DODate='" & Format(dtDODate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "OriCountryName='" & G_objService.SB_FormatSQLString(strOriCountryName) & "',"
		strSQL = strSQL & "OutCountryName='" & G_objService.SB_FormatSQLString(strOutCountryName) & "',"

		strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "OPNo='" & G_objService.SB_FormatSQLString(strOPNo) & "',"

		strSQL = strSQL & "YFEE=" & cYFEE & ","
		strSQL = strSQL & "CIFFee=" & cCIFFee & ","
		' Ends with a space, and the WHERE text below starts with another. With FOBFee 0 and key
		' 42 the tail reads "FOBFee=0  Where ReportID =42".
		strSQL = strSQL & "FOBFee=" & cFOBFee & " "

		' Only the row with the current key is touched. SaveToDB builds this statement only for
		' CHANGED objects, never for NEW ones whose key is -1.
		strSQL = strSQL & " Where ReportID =" & lReportID
		' Only builds the text. SaveToDB runs it through DB_ExecUpdateSQL.
		GetUpdateSQL = strSQL
	End Function
	
	''' <summary>
	''' Builds an INSERT of every column except ReportID; SaveToDB takes the new key from
	''' DB_GetInsertID instead. The column list and the value list are matched only by position.
	''' Both must keep the same count and order, and a column added to one belongs at the same place
	''' in the other.
	''' </summary>
	Public Function GetInsertSQL() As String
		Dim strSQL As String
		' Column names come in one block and values in a second, so a shifted line is not caught
		' while building. It shows up only when the database rejects a value or stores it in the
		' wrong column.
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
		strSQL = strSQL & "SubmitInfoDate,"
		strSQL = strSQL & "ImExType,"
		strSQL = strSQL & "Con20GPCount,"
		strSQL = strSQL & "Con40GPCount,"
		strSQL = strSQL & "Con20TANKCount,"
		strSQL = strSQL & "PLTCustomerNo,"
		strSQL = strSQL & "PLTForwarderNo,"
		strSQL = strSQL & "PLTCustomNo,"
		strSQL = strSQL & "PLTTruckNo,"
		strSQL = strSQL & "PLTWareHouseNo,"
		strSQL = strSQL & "AirSeaType,"
		strSQL = strSQL & "ZCReMark,"
		strSQL = strSQL & "TruckWearReMark,"
		strSQL = strSQL & "CustomReMark,"
		strSQL = strSQL & "CauseForChangeBKGNote,"
		strSQL = strSQL & "WorkState,"
		strSQL = strSQL & "CarrierNumber,"
		strSQL = strSQL & "ShprNo,"
		strSQL = strSQL & "ConsiGneeNo,"
		strSQL = strSQL & "CertificateNumber,"
		strSQL = strSQL & "TransitPort,"
		strSQL = strSQL & "CustomsNumber,"
		strSQL = strSQL & "IMModelType,"
		strSQL = strSQL & "MidShippingDate,"
		strSQL = strSQL & "midVesselName,"
		strSQL = strSQL & "SecondCode,"
		strSQL = strSQL & "EDICode,"
		strSQL = strSQL & "Tariff,"
		strSQL = strSQL & "TaxDuty,"
		strSQL = strSQL & "ClearanceType,"
		strSQL = strSQL & "POLName,"
		strSQL = strSQL & "PODName,"
		strSQL = strSQL & "TXDC,"
		strSQL = strSQL & "CusSpType,"
		strSQL = strSQL & "RecBillDate,"
		strSQL = strSQL & "TempConNote,"
		strSQL = strSQL & "SubInMainDate,"
		strSQL = strSQL & "MidArriveDate,"
		strSQL = strSQL & "CusClearDate,"
		strSQL = strSQL & "CusDeclaration,"
		strSQL = strSQL & "EXTotal,"
		strSQL = strSQL & "ActTotal,"
		strSQL = strSQL & "FATName,"
		strSQL = strSQL & "FATDutyCode,"
		strSQL = strSQL & "TimeType,"
		strSQL = strSQL & "TruckNote,"
		strSQL = strSQL & "DODate,"
		strSQL = strSQL & "OriCountryName,"
		strSQL = strSQL & "OutCountryName,"


		strSQL = strSQL & "SalesNo,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "OPNo,"

		strSQL = strSQL & "YFEE,"
		strSQL = strSQL & "CIFFee,"
		' There is no comma after the last column, and the closing parenthesis comes with the ")
		' Values(" text below. A column added after FOBFee needs a comma here and on the FOBFee
		' value line.
		strSQL = strSQL & "FOBFee"

		' Values follow the column list above one for one: text and dates quoted, numbers bare.
		strSQL = strSQL & ") Values("
		' Each value line stays aligned with its column line above. For example, the fifth column,
		' ShipmentType, takes lShipmentType, the fifth value.
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWWLNO) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPONO) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipmentNO) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDNNO) & "',"
		strSQL = strSQL & lShipmentType & ","
		strSQL = strSQL & lShipmentModelType & ","
		strSQL = strSQL & lBLType & ","
		strSQL = strSQL & lIncotermType & ","
		strSQL = strSQL & "'" & Format(dtCOONO, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrier) & "',"
		strSQL = strSQL & lRGType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOL) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOD) & "',"
		strSQL = strSQL & "'" & Format(dtRETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtRETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lComodityType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDGClassfication) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUNCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerType) & "',"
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
		strSQL = strSQL & "'" & Format(dtPreAlloCheckFlag, "yyyy-MM-dd HH:mm:ss") & "',"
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
		' Quoted the same way as RG in GetUpdateSQL.
		strSQL = strSQL & "'" & lRG & "',"
		strSQL = strSQL & "'" & Format(dtSendBLTwoDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtETD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtETA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtATD, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtATA, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtPODCNTRReturnDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & cBookingQuantity & ","
		strSQL = strSQL & lCANCEL & ","
		strSQL = strSQL & lChangeBKGFlag & ","
		' Quoted the same way as CauseForCancelBKGFlag in GetUpdateSQL.
		strSQL = strSQL & "'" & lCauseForCancelBKGFlag & "',"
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
		strSQL = strSQL & "'" & Format(dtSubmitInfoDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lImExType & ","
		strSQL = strSQL & lCon20GPCount & ","
		strSQL = strSQL & lCon40GPCount & ","
		strSQL = strSQL & lCon20TANKCount & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPLTCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPLTForwarderNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPLTCustomNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPLTTruckNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPLTWareHouseNo) & "',"
		strSQL = strSQL & lAirSeaType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strZCReMark) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckWearReMark) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomReMark) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCauseForChangeBKGNote) & "',"
		strSQL = strSQL & lWorkState & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNumber) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShprNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsiGneeNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCertificateNumber) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransitPort) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomsNumber) & "',"
		' Matches the IMModelType column, which also follows CustomsNumber in the list above.
		strSQL = strSQL & lIMModelType & ","
		strSQL = strSQL & "'" & Format(dtMidShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strmidVesselName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSecondCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEDICode) & "',"
		strSQL = strSQL & cTariff & ","
		strSQL = strSQL & cTaxDuty & ","
		strSQL = strSQL & lClearanceType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPOLName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPODName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTXDC) & "',"
		strSQL = strSQL & lCusSpType & ","
		strSQL = strSQL & "'" & Format(dtRecBillDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTempConNote) & "',"
		strSQL = strSQL & "'" & Format(dtSubInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtMidArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtCusClearDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCusDeclaration) & "',"
		strSQL = strSQL & cEXTotal & ","
		strSQL = strSQL & cActTotal & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFATName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFATDutyCode) & "',"
		strSQL = strSQL & lTimeType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckNote) & "',"
		strSQL = strSQL & "'" & Format(dtDODate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOriCountryName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutCountryName) & "',"


		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOPNo) & "',"


		strSQL = strSQL & cYFEE & ","
		strSQL = strSQL & cCIFFee & ","
		' Last value, so there is no trailing comma, matching FOBFee as the last column above.
		strSQL = strSQL & cFOBFee & " "

		' Closes the value list. The statement names no key; SaveToDB gets the new ReportID from
		' DB_GetInsertID.
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function
	
	''' <summary>
	''' Resets every field to its empty value: text "", dates 1900-01-01, amounts 0, key -1, status
	''' NEW. Integer codes do not share one empty value. Most reset to -1, including the container
	''' counts. lCANCEL, lCauseForCancelBKGFlag, lAirSeaType, lWorkState, lIMModelType,
	''' lClearanceType, lCusSpType and lTimeType reset to 0. Because a save writes every column,
	''' saving a cleared object stores exactly these values.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' strErrorMsg is not reset here, so the text left by the failure that led to a clear can
		' still be read afterwards.
		lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW

		'数据表内容
		lReportID = -1
		' With WWLNO empty again, the next SaveToDB of this object generates a fresh flow number.
		strWWLNO = ""
		strPONO = ""
		strShipmentNO = ""
		strDNNO = ""
		' -1 is the cleared value for most integer codes, and it is what a save writes for any
		' such code the caller never sets.
		lShipmentType = -1
		lShipmentModelType = -1
		lBLType = -1
		lIncotermType = -1
		' CDate on this literal gives the 1900-01-01 date used as the cleared value for every date
		' field. The SQL builders write it like any other date.
		dtCOONO = CDate("1900-01-01")
		strCarrier = ""
		lRGType = -1
		strPOL = ""
		strPOD = ""
		dtRETD = CDate("1900-01-01")
		dtRETA = CDate("1900-01-01")
		lComodityType = -1
		strDGClassfication = ""
		strUNCode = ""
		strContainerType = ""
		' Amounts reset to 0 and are saved as 0 unless they are set.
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
		dtPreAlloCheckFlag = CDate("1900-01-01")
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
		lRG = -1
		dtSendBLTwoDate = CDate("1900-01-01")
		dtETD = CDate("1900-01-01")
		dtETA = CDate("1900-01-01")
		dtATD = CDate("1900-01-01")
		dtATA = CDate("1900-01-01")
		dtPODCNTRReturnDate = CDate("1900-01-01")
		cBookingQuantity = 0
		lCANCEL = 0
		lChangeBKGFlag = -1
		' This field is set through its property, unlike its neighbours. The setter calls
		' ChangeObjStatus, which leaves a NEW object alone, so this line depends on the status
		' having been set to NEW at the top of the method.
		CauseForCancelBKGFlag = 0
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
		lImExType = -1
		lCon20GPCount = -1
		lCon40GPCount = -1
		lCon20TANKCount = -1
		strPLTCustomerNo = ""
		strPLTForwarderNo = ""
		strPLTCustomNo = ""
		strPLTTruckNo = ""
		strPLTWareHouseNo = ""
		lAirSeaType = 0
		strZCReMark = ""
		strTruckWearReMark = ""
		strCustomReMark = ""
		strCauseForChangeBKGNote = ""
		lWorkState = 0
		strCarrierNumber = ""
		strShprNo = ""
		strConsiGneeNo = ""
		strCertificateNumber = ""
		strTransitPort = ""
		strCustomsNumber = ""
		lIMModelType = 0
		dtMidShippingDate = CDate("1900-01-01")
		strmidVesselName = ""
		strSecondCode = ""
		strEDICode = ""
		cTariff = 0
		cTaxDuty = 0
		lClearanceType = 0
		strPOLName = ""
		strPODName = ""
		strTXDC = ""
		lCusSpType = 0
		dtRecBillDate = CDate("1900-01-01")
		strTempConNote = ""
		dtSubInMainDate = CDate("1900-01-01")
		dtMidArriveDate = CDate("1900-01-01")
		dtCusClearDate = CDate("1900-01-01")
		strCusDeclaration = ""
		cEXTotal = 0
		cActTotal = 0
		strFATName = ""
		strFATDutyCode = ""
		lTimeType = 0
		strTruckNote = ""
		dtDODate = CDate("1900-01-01")
		strOriCountryName = ""
		strOutCountryName = ""


		strSalesNo = ""
		strMakingPersonNo = ""
		strOPNo = ""

		cYFEE = 0
		cCIFFee = 0
		' This is the last reset in the list. A field added to the class without a line here keeps
		' its previous value after LoadFromDB fails or Delete succeeds.
		cFOBFee = 0


	End Sub
	
	''' <summary>
	''' Private and called only from the constructor.
	''' </summary>
	Private Sub SetDefaultNew()
		' Passes no argument, so bCopy takes its default False, and a new object starts from the
		' same values as one reset by ClearData.
		Call ClearData()
		
	End Sub
	
	''' <summary>
	''' Called by every setter after a value really changes. Only LOADED moves to CHANGED. NEW stays
	''' NEW, so an object that was never saved is still inserted rather than updated. CHANGED stays
	''' as it is. LOCKED stays LOCKED, so edits to a locked object are kept in memory but SaveToDB
	''' rejects the object.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_NEW
			Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
			Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOADED
				lObjStatus = SysConst.SysObjStatusConstants.SYS_OBJSTATUS_CHANGED
			' There is no Case Else, so a status outside these four, which only the ObjStatus
			' setter can assign, also stays as it is.
			Case SysConst.SysObjStatusConstants.SYS_OBJSTATUS_LOCKED
		End Select
	End Sub

End Class
