' Keeps one row of the SvcCusDetail table in memory and moves it to and from the database through
' the inherited G_objService. SetService must attach that service before any load, save or delete.
' Each column has a private field and a property, and setters that change a value call
' ChangeObjStatus, which turns a synced object into a modified one. LoadFromDB and Delete read a
' row through LoadDataFromDB, and SaveToDB picks GetInsertSQL or GetUpdateSQL from lObjStatus.
' ClearData resets every field to the blank state a new object starts in.
Imports CalvoBex

''' <summary>
''' G_objService is not declared here, so it comes from SysBaseCargo; within this class only
''' SetService assigns it.
''' </summary>
Public Class SvcCusDetail
	Inherits CalvoBex.SysBaseCargo

	'------------------------------------------------------------------------
	' This Module SvcCusDetail 海关提单明细,继承于 SysBaseCargo
	' 模块主键:CusDetailID
	'------------------------------------------------------------------------
	Dim strErrorMsg As String
	''' <summary>
	''' Drives SaveToDB: OBJNEW inserts, OBJMODI updates, OBJSYNC does nothing, and any other value
	''' is rejected. New, ClearData, Delete and CopyFromDB set OBJNEW, LoadFromDB sets OBJMODI, and
	''' a successful save sets OBJSYNC.
	''' </summary>
	Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	' 常规属性
	Dim lCusDetailID As Integer
	''' <summary>
	''' ClearData sets this field and lOMSOrderItemID to -1, while the other integer fields clear to
	''' 0, so a cleared object saved without setting them writes -1 into those columns.
	''' </summary>
	Dim lCusBillID As Integer
	Dim strCargoNo As String
	Dim cUnitPrice As Decimal
	Dim cAmount As Decimal
	Dim cTolAmount As Decimal
	Dim strCargoNameE As String
	Dim strMatnrNo As String
	Dim cRalUnitPrice As Decimal
	Dim cRalQty As Decimal
	Dim cPerUnitPrice As Decimal
	Dim cPerTotalAmount As Decimal
	Dim strHSCODE As String
	Dim cOrderQty As Decimal
	Dim cShippedQty As Decimal
	Dim cNoTransQty As Decimal
	Dim cOrderWT As Decimal
	Dim cOrderVol As Decimal
	Dim lUnitType As Integer
	Dim strCargoName As String
	Dim strGRemarks As String
	''' <summary>
	''' The date fields clear to 1900-01-01 rather than to the Date default, and that value is
	''' written out as-is by both SQL builders.
	''' </summary>
	Dim dtMakingDate As Date
	Dim strMakingPersonNo As String
	''' <summary>
	''' Nothing in this class stamps LatestDate, LatestPersonNo or the Making pair on save; they
	''' change in the database only if the caller sets them before SaveToDB.
	''' </summary>
	Dim dtLatestDate As Date
	Dim strLatestPersonNo As String
	Dim cOrderNetWT As Decimal
	Dim cBatch As Decimal
	Dim dtProductionDate As Date
	Dim dtExpiryDate As Date
	Dim strPOSONo As String
	Dim cOutQty As Decimal
	Dim cOutWT As Decimal
	Dim cOutVol As Decimal
	Dim strDNSNNo As String
	Dim strOrgCountryNo As String
	Dim strUNMark As String
	Dim lCurrencyType As Integer
	Dim strUNo As String
	Dim lOMSOrderItemID As Integer
	Dim strPackageNo As String
	Dim strclassNo As String
	Dim strInvoCode As String
	Dim strExemption As String
	Dim strtariff As String
	Dim strincrement As String
	Dim strcertificate As String
	Dim strLineNum As String
	Dim strRecNum As String
	Dim strSpecModel As String
	Dim strRalUnitTypeNo As String
	Dim cQty1 As Decimal
	Dim strUnitTypeNo1 As String
	Dim cQty2 As Decimal
	Dim strUnitTypeNo2 As String
	Dim strCurrencyTypeNo As String
	Dim strDestCountryNo As String
	Dim strCargoSourceNo As String

	''' <summary>
	''' A new object is fully cleared: status OBJNEW, key -1, no row behind it. SetService must
	''' still be called before any database method.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' Attaches the service only when DB_IsConnect reports a live connection; on False the previous
	''' G_objService stays in place. Nothing is handed back through the ByRef parameter.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			Me.G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function


	''' <summary>
	''' The setter writes the status directly and skips ChangeObjStatus. A caller can therefore
	''' force OBJSYNC to make SaveToDB a no-op, or force OBJNEW to make it insert again.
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

	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property

	''' <summary>
	''' Unlike every other column setter, this one neither compares values nor calls
	''' ChangeObjStatus, so pointing the object at another key does not by itself mark it changed.
	''' With OBJMODI status, the next SaveToDB then writes the current fields into the row with the
	''' new key.
	''' </summary>
	Public Property CusDetailID() As Integer
		Get
			Return lCusDetailID
		End Get
		Set(ByVal Value As Integer)
			lCusDetailID = Value
		End Set
	End Property

	''' <summary>
	''' Every column setter below follows this pattern: it stores only a different value and then
	''' calls ChangeObjStatus. Example: after a save the object is OBJSYNC. Setting CusBillID to the
	''' same number keeps it OBJSYNC, and a second SaveToDB returns True without SQL. A different
	''' number makes it OBJMODI, and the next save issues an UPDATE.
	''' </summary>
	Public Property CusBillID() As Integer
		Get
			Return lCusBillID
		End Get
		Set(ByVal Value As Integer)
			If lCusBillID <> Value Then
				lCusBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoNo() As String
		Get
			Return strCargoNo
		End Get
		Set(ByVal Value As String)
			' For strings, VB's <> treats Nothing and an empty string as equal, so assigning
			' Nothing over an empty value neither stores it nor marks the object changed.
			If strCargoNo <> Value Then
				strCargoNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitPrice() As Decimal
		Get
			Return cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cUnitPrice <> Value Then
				cUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Amount() As Decimal
		Get
			Return cAmount
		End Get
		Set(ByVal Value As Decimal)
			If cAmount <> Value Then
				cAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TolAmount() As Decimal
		Get
			Return cTolAmount
		End Get
		Set(ByVal Value As Decimal)
			If cTolAmount <> Value Then
				cTolAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoNameE() As String
		Get
			Return strCargoNameE
		End Get
		Set(ByVal Value As String)
			If strCargoNameE <> Value Then
				strCargoNameE = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MatnrNo() As String
		Get
			Return strMatnrNo
		End Get
		Set(ByVal Value As String)
			If strMatnrNo <> Value Then
				strMatnrNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property RalUnitPrice() As Decimal
		Get
			Return cRalUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cRalUnitPrice <> Value Then
				cRalUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property RalQty() As Decimal
		Get
			Return cRalQty
		End Get
		Set(ByVal Value As Decimal)
			If cRalQty <> Value Then
				cRalQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PerUnitPrice() As Decimal
		Get
			Return cPerUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cPerUnitPrice <> Value Then
				cPerUnitPrice = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PerTotalAmount() As Decimal
		Get
			Return cPerTotalAmount
		End Get
		Set(ByVal Value As Decimal)
			If cPerTotalAmount <> Value Then
				cPerTotalAmount = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property HSCODE() As String
		Get
			Return strHSCODE
		End Get
		Set(ByVal Value As String)
			If strHSCODE <> Value Then
				strHSCODE = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderQty() As Decimal
		Get
			Return cOrderQty
		End Get
		Set(ByVal Value As Decimal)
			If cOrderQty <> Value Then
				cOrderQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ShippedQty() As Decimal
		Get
			Return cShippedQty
		End Get
		Set(ByVal Value As Decimal)
			If cShippedQty <> Value Then
				cShippedQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property NoTransQty() As Decimal
		Get
			Return cNoTransQty
		End Get
		Set(ByVal Value As Decimal)
			If cNoTransQty <> Value Then
				cNoTransQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderWT() As Decimal
		Get
			Return cOrderWT
		End Get
		Set(ByVal Value As Decimal)
			If cOrderWT <> Value Then
				cOrderWT = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderVol() As Decimal
		Get
			Return cOrderVol
		End Get
		Set(ByVal Value As Decimal)
			If cOrderVol <> Value Then
				cOrderVol = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitType() As Integer
		Get
			Return lUnitType
		End Get
		Set(ByVal Value As Integer)
			If lUnitType <> Value Then
				lUnitType = Value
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

	Public Property GRemarks() As String
		Get
			Return strGRemarks
		End Get
		Set(ByVal Value As String)
			If strGRemarks <> Value Then
				strGRemarks = Value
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
				dtMakingDate = Value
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

	Public Property OrderNetWT() As Decimal
		Get
			Return cOrderNetWT
		End Get
		Set(ByVal Value As Decimal)
			If cOrderNetWT <> Value Then
				cOrderNetWT = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Batch() As Decimal
		Get
			Return cBatch
		End Get
		Set(ByVal Value As Decimal)
			If cBatch <> Value Then
				cBatch = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ProductionDate() As Date
		Get
			Return dtProductionDate
		End Get
		Set(ByVal Value As Date)
			If dtProductionDate <> Value Then
				dtProductionDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ExpiryDate() As Date
		Get
			Return dtExpiryDate
		End Get
		Set(ByVal Value As Date)
			If dtExpiryDate <> Value Then
				dtExpiryDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property POSONo() As String
		Get
			Return strPOSONo
		End Get
		Set(ByVal Value As String)
			If strPOSONo <> Value Then
				strPOSONo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OutQty() As Decimal
		Get
			Return cOutQty
		End Get
		Set(ByVal Value As Decimal)
			If cOutQty <> Value Then
				cOutQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OutWT() As Decimal
		Get
			Return cOutWT
		End Get
		Set(ByVal Value As Decimal)
			If cOutWT <> Value Then
				cOutWT = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OutVol() As Decimal
		Get
			Return cOutVol
		End Get
		Set(ByVal Value As Decimal)
			If cOutVol <> Value Then
				cOutVol = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DNSNNo() As String
		Get
			Return strDNSNNo
		End Get
		Set(ByVal Value As String)
			If strDNSNNo <> Value Then
				strDNSNNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrgCountryNo() As String
		Get
			Return strOrgCountryNo
		End Get
		Set(ByVal Value As String)
			If strOrgCountryNo <> Value Then
				strOrgCountryNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UNMark() As String
		Get
			Return strUNMark
		End Get
		Set(ByVal Value As String)
			If strUNMark <> Value Then
				strUNMark = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CurrencyType() As Integer
		Get
			Return lCurrencyType
		End Get
		Set(ByVal Value As Integer)
			If lCurrencyType <> Value Then
				lCurrencyType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UNo() As String
		Get
			Return strUNo
		End Get
		Set(ByVal Value As String)
			If strUNo <> Value Then
				strUNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OMSOrderItemID() As Integer
		Get
			Return lOMSOrderItemID
		End Get
		Set(ByVal Value As Integer)
			If lOMSOrderItemID <> Value Then
				lOMSOrderItemID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PackageNo() As String
		Get
			Return strPackageNo
		End Get
		Set(ByVal Value As String)
			If strPackageNo <> Value Then
				strPackageNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property classNo() As String
		Get
			Return strclassNo
		End Get
		Set(ByVal Value As String)
			If strclassNo <> Value Then
				strclassNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InvoCode() As String
		Get
			Return strInvoCode
		End Get
		Set(ByVal Value As String)
			If strInvoCode <> Value Then
				strInvoCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Exemption() As String
		Get
			Return strExemption
		End Get
		Set(ByVal Value As String)
			If strExemption <> Value Then
				strExemption = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property tariff() As String
		Get
			Return strtariff
		End Get
		Set(ByVal Value As String)
			If strtariff <> Value Then
				strtariff = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property increment() As String
		Get
			Return strincrement
		End Get
		Set(ByVal Value As String)
			If strincrement <> Value Then
				strincrement = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property certificate() As String
		Get
			Return strcertificate
		End Get
		Set(ByVal Value As String)
			If strcertificate <> Value Then
				strcertificate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LineNum() As String
		Get
			Return strLineNum
		End Get
		Set(ByVal Value As String)
			If strLineNum <> Value Then
				strLineNum = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property RecNum() As String
		Get
			Return strRecNum
		End Get
		Set(ByVal Value As String)
			If strRecNum <> Value Then
				strRecNum = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SpecModel() As String
		Get
			Return strSpecModel
		End Get
		Set(ByVal Value As String)
			If strSpecModel <> Value Then
				strSpecModel = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property RalUnitTypeNo() As String
		Get
			Return strRalUnitTypeNo
		End Get
		Set(ByVal Value As String)
			If strRalUnitTypeNo <> Value Then
				strRalUnitTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Qty1() As Decimal
		Get
			Return cQty1
		End Get
		Set(ByVal Value As Decimal)
			If cQty1 <> Value Then
				cQty1 = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitTypeNo1() As String
		Get
			Return strUnitTypeNo1
		End Get
		Set(ByVal Value As String)
			If strUnitTypeNo1 <> Value Then
				strUnitTypeNo1 = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Qty2() As Decimal
		Get
			Return cQty2
		End Get
		Set(ByVal Value As Decimal)
			If cQty2 <> Value Then
				cQty2 = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property UnitTypeNo2() As String
		Get
			Return strUnitTypeNo2
		End Get
		Set(ByVal Value As String)
			If strUnitTypeNo2 <> Value Then
				strUnitTypeNo2 = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Stored and saved independently of the Integer CurrencyType; nothing in this class keeps the
	''' two in step.
	''' </summary>
	Public Property CurrencyTypeNo() As String
		Get
			Return strCurrencyTypeNo
		End Get
		Set(ByVal Value As String)
			If strCurrencyTypeNo <> Value Then
				strCurrencyTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DestCountryNo() As String
		Get
			Return strDestCountryNo
		End Get
		Set(ByVal Value As String)
			If strDestCountryNo <> Value Then
				strDestCountryNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoSourceNo() As String
		Get
			Return strCargoSourceNo
		End Get
		Set(ByVal Value As String)
			If strCargoSourceNo <> Value Then
				strCargoSourceNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property


	''' <summary>
	''' Resolves the key first. A negative argument, the default -1, means use lCusDetailID, and if
	''' that is also negative the call returns False without touching the object. Key 0 passes both
	''' checks and is queried like any other.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		If lKey < 0 Then
			lKey = lCusDetailID
		End If
		If lKey < 0 Then
			Return False
		End If

		If LoadDataFromDB(lKey) Then
			lCusDetailID = lKey
			' The status is OBJMODI rather than OBJSYNC, so a SaveToDB straight after loading
			' still runs a full UPDATE of the row.
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJMODI
			Return True
		Else
			' A failed load wipes the object, including any unsaved edits and the previous key,
			' leaving it as OBJNEW with key -1.
			ClearData(False)
			Return False
		End If
	End Function

	''' <summary>
	''' Resolves the key the same way as LoadFromDB, and a negative result returns False with the
	''' object untouched. If the reload below fails, LoadFromDB has already cleared the object. On
	''' success, SaveToDB later stores the new key it gets back from DB_GetInsertID.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		If lKey < 0 Then
			lKey = lCusDetailID
		End If
		If lKey < 0 Then
			Return False
		End If

		' This path is for an object that was just saved, whose fields already match the row. As
		' on the reload path below, the ID is dropped and the status flips to OBJNEW, so the next
		' SaveToDB inserts a copy. LoadFromDB leaves the status at OBJMODI, so a freshly loaded
		' object takes the reload path instead.
		If lKey = lCusDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSYNC Then
			lCusDetailID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
			Return True
		Else

			If LoadFromDB(lKey) Then
				lCusDetailID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
				Return True
			Else
				Return False
			End If

		End If
	End Function

	''' <summary>
	''' Chooses the action from lObjStatus alone and never compares fields with the database. Any
	''' exception from the service calls is caught, its message is stored in strErrorMsg, and False
	''' is returned.
	''' </summary>
	Public Function SaveToDB() As Boolean
		Dim strSQL As String = String.Empty

		Try
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
					strSQL = GetInsertSQL()
					' The return value overwrites lCusDetailID before it is checked. On failure
					' the key holds whatever came back (0 or a negative number) and the status
					' stays OBJNEW, so a retry inserts again.
					lCusDetailID = G_objService.DB_GetInsertID(strSQL, False)
					If lCusDetailID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSYNC
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						Return False
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJMODI
					' The UPDATE writes every column, not only the changed ones, to the row named
					' by lCusDetailID.
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSYNC
						Return True
					Else
						strErrorMsg = "更新数据错误!"
						Return False
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.OBJSYNC
					Return True
				' OBJEMPTY and any unlisted status end here. ChangeObjStatus leaves OBJEMPTY as it
				' is, so editing fields alone does not make such an object savable.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					Return False
			End Select
		Catch Ex As Exception
			strErrorMsg = Ex.Message
			Return False
		End Try

	End Function

	''' <summary>
	''' Resolves the key as LoadFromDB does, then reads the row so that a missing key fails with a
	''' message before any DELETE runs. That read goes through LoadDataFromDB, which overwrites this
	''' object's fields with the target row even when lKey differs from lCusDetailID, and it changes
	''' neither the key nor the status.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String = String.Empty

		If lKey < 0 Then
			lKey = lCusDetailID
		End If

		If lKey < 0 Then
			strErrorMsg = "请输入删除编号!"
			Return False
		Else

			' A row that does not exist leaves the fields as they were. A read that throws partway
			' keeps the columns copied before the error.
			If LoadDataFromDB(lKey) = False Then
				strErrorMsg = "LoadDataFromDB错误!"
				Return False
			End If

		End If

		' lKey is an Integer, so only digits (and a sign) follow the equals sign.
		strSQL = "Delete From SvcCusDetail Where CusDetailID= " & lKey
		Try
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' Success resets the whole object, so the same instance can be filled and saved as
				' a new row. The deleted key is not kept anywhere.
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
				Call ClearData(False)
				Return True
			Else
				strErrorMsg = "删除数据错误!"
				Return False
			End If
		Catch Ex As Exception
			strErrorMsg = Ex.Message
			Return False
		End Try

	End Function


	''' <summary>
	''' Copies the first row returned for lKey into the fields: numbers through SB_MyVal, text
	''' through SB_MyTrim and dates through DB_MyDate. It sets neither lCusDetailID nor lObjStatus,
	''' leaving those to LoadFromDB and Delete. Exceptions are logged with Sys_WriteDebug and turned
	''' into False.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

		Dim mySQL As String
		Dim tbTemp As DataTable

		Try
			mySQL = "Select * From SvcCusDetail Where CusDetailID= " & lKey
			tbTemp = G_objService.DB_ExecSelectSQLTable(mySQL, False)

			' A Nothing table and an empty table both mean no such row, and in both cases no field
			' is changed.
			If tbTemp Is Nothing Then
				Return False
			End If

			If tbTemp.Rows.Count = 0 Then
				Return False
			End If

			' Only Rows(0) is read. CusDetailID itself is not copied, because LoadFromDB assigns
			' the key after a successful read.
			lCusBillID = G_objService.SB_MyVal(tbTemp.Rows(0).Item("CusBillID"))
			strCargoNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("CargoNo"))
			cUnitPrice = G_objService.SB_MyVal(tbTemp.Rows(0).Item("UnitPrice"))
			cAmount = G_objService.SB_MyVal(tbTemp.Rows(0).Item("Amount"))
			cTolAmount = G_objService.SB_MyVal(tbTemp.Rows(0).Item("TolAmount"))
			strCargoNameE = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("CargoNameE"))
			strMatnrNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("MatnrNo"))
			cRalUnitPrice = G_objService.SB_MyVal(tbTemp.Rows(0).Item("RalUnitPrice"))
			cRalQty = G_objService.SB_MyVal(tbTemp.Rows(0).Item("RalQty"))
			cPerUnitPrice = G_objService.SB_MyVal(tbTemp.Rows(0).Item("PerUnitPrice"))
			cPerTotalAmount = G_objService.SB_MyVal(tbTemp.Rows(0).Item("PerTotalAmount"))
			strHSCODE = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("HSCODE"))
			cOrderQty = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OrderQty"))
			cShippedQty = G_objService.SB_MyVal(tbTemp.Rows(0).Item("ShippedQty"))
			cNoTransQty = G_objService.SB_MyVal(tbTemp.Rows(0).Item("NoTransQty"))
			cOrderWT = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OrderWT"))
			cOrderVol = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OrderVol"))
			lUnitType = G_objService.SB_MyVal(tbTemp.Rows(0).Item("UnitType"))
			strCargoName = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("CargoName"))
			strGRemarks = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("GRemarks"))
			' Columns are looked up by name, and DataRow.Item throws for a name the table lacks,
			' which fails the whole load. A renamed column must change here, in both SQL builders
			' and in ClearData.
			dtMakingDate = G_objService.DB_MyDate(tbTemp.Rows(0).Item("MakingDate"))
			strMakingPersonNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("MakingPersonNo"))
			dtLatestDate = G_objService.DB_MyDate(tbTemp.Rows(0).Item("LatestDate"))
			strLatestPersonNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("LatestPersonNo"))
			cOrderNetWT = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OrderNetWT"))
			cBatch = G_objService.SB_MyVal(tbTemp.Rows(0).Item("Batch"))
			dtProductionDate = G_objService.DB_MyDate(tbTemp.Rows(0).Item("ProductionDate"))
			dtExpiryDate = G_objService.DB_MyDate(tbTemp.Rows(0).Item("ExpiryDate"))
			strPOSONo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("POSONo"))
			cOutQty = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OutQty"))
			cOutWT = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OutWT"))
			cOutVol = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OutVol"))
			strDNSNNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("DNSNNo"))
			strOrgCountryNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("OrgCountryNo"))
			strUNMark = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("UNMark"))
			lCurrencyType = G_objService.SB_MyVal(tbTemp.Rows(0).Item("CurrencyType"))
			strUNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("UNo"))
			lOMSOrderItemID = G_objService.SB_MyVal(tbTemp.Rows(0).Item("OMSOrderItemID"))
			strPackageNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("PackageNo"))
			strclassNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("classNo"))
			strInvoCode = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("InvoCode"))
			strExemption = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("Exemption"))
			strtariff = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("tariff"))
			strincrement = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("increment"))
			strcertificate = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("certificate"))
			strLineNum = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("LineNum"))
			strRecNum = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("RecNum"))
			strSpecModel = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("SpecModel"))
			strRalUnitTypeNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("RalUnitTypeNo"))
			cQty1 = G_objService.SB_MyVal(tbTemp.Rows(0).Item("Qty1"))
			strUnitTypeNo1 = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("UnitTypeNo1"))
			cQty2 = G_objService.SB_MyVal(tbTemp.Rows(0).Item("Qty2"))
			strUnitTypeNo2 = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("UnitTypeNo2"))
			strCurrencyTypeNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("CurrencyTypeNo"))
			strDestCountryNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("DestCountryNo"))
			strCargoSourceNo = G_objService.SB_MyTrim(tbTemp.Rows(0).Item("CargoSourceNo"))

			Return True

		Catch ex As Exception
			G_objService.Sys_WriteDebug("SvcCusDetail.LoadDataFromDB", ex.Message)
			Return False
		End Try

	End Function

	''' <summary>
	''' Builds one UPDATE that sets every column from the current fields and targets lCusDetailID.
	''' It does not check lObjStatus; SaveToDB calls it only for OBJMODI. Text values pass through
	''' SB_FormatSQLString inside single quotes, and numbers are appended as their text form.
	''' </summary>
	Public Function GetUpdateSQL() As String
		Dim mySQL As String
		mySQL = "Update SvcCusDetail Set "

		mySQL = mySQL & "CusBillID =" & lCusBillID & ","
		mySQL = mySQL & "CargoNo ='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		' Example: a cUnitPrice of 12.5 adds UnitPrice =12.5, with no quotes, while a date field
		' becomes a quoted literal such as '1900-01-01 00:00:00'.
		mySQL = mySQL & "UnitPrice =" & cUnitPrice & ","
		mySQL = mySQL & "Amount =" & cAmount & ","
		mySQL = mySQL & "TolAmount =" & cTolAmount & ","
		mySQL = mySQL & "CargoNameE ='" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
		mySQL = mySQL & "MatnrNo ='" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
		mySQL = mySQL & "RalUnitPrice =" & cRalUnitPrice & ","
		mySQL = mySQL & "RalQty =" & cRalQty & ","
		mySQL = mySQL & "PerUnitPrice =" & cPerUnitPrice & ","
		mySQL = mySQL & "PerTotalAmount =" & cPerTotalAmount & ","
		mySQL = mySQL & "HSCODE ='" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
		mySQL = mySQL & "OrderQty =" & cOrderQty & ","
		mySQL = mySQL & "ShippedQty =" & cShippedQty & ","
		mySQL = mySQL & "NoTransQty =" & cNoTransQty & ","
		mySQL = mySQL & "OrderWT =" & cOrderWT & ","
		mySQL = mySQL & "OrderVol =" & cOrderVol & ","
		mySQL = mySQL & "UnitType =" & lUnitType & ","
		mySQL = mySQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
		mySQL = mySQL & "GRemarks ='" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
		' Dates use a fixed 24-hour pattern, so the time of day is kept to the second and
		' fractions of a second are dropped.
		mySQL = mySQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		mySQL = mySQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		mySQL = mySQL & "OrderNetWT =" & cOrderNetWT & ","
		mySQL = mySQL & "Batch =" & cBatch & ","
		mySQL = mySQL & "ProductionDate ='" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "ExpiryDate ='" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "POSONo ='" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
		mySQL = mySQL & "OutQty =" & cOutQty & ","
		mySQL = mySQL & "OutWT =" & cOutWT & ","
		mySQL = mySQL & "OutVol =" & cOutVol & ","
		mySQL = mySQL & "DNSNNo ='" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
		mySQL = mySQL & "OrgCountryNo ='" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
		mySQL = mySQL & "UNMark ='" & G_objService.SB_FormatSQLString(strUNMark) & "',"
		mySQL = mySQL & "CurrencyType =" & lCurrencyType & ","
		mySQL = mySQL & "UNo ='" & G_objService.SB_FormatSQLString(strUNo) & "',"
		mySQL = mySQL & "OMSOrderItemID =" & lOMSOrderItemID & ","
		mySQL = mySQL & "PackageNo ='" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
		mySQL = mySQL & "classNo ='" & G_objService.SB_FormatSQLString(strclassNo) & "',"
		mySQL = mySQL & "InvoCode ='" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
		mySQL = mySQL & "Exemption ='" & G_objService.SB_FormatSQLString(strExemption) & "',"
		mySQL = mySQL & "tariff ='" & G_objService.SB_FormatSQLString(strtariff) & "',"
		mySQL = mySQL & "increment ='" & G_objService.SB_FormatSQLString(strincrement) & "',"
		mySQL = mySQL & "certificate ='" & G_objService.SB_FormatSQLString(strcertificate) & "',"
		mySQL = mySQL & "LineNum ='" & G_objService.SB_FormatSQLString(strLineNum) & "',"
		mySQL = mySQL & "RecNum ='" & G_objService.SB_FormatSQLString(strRecNum) & "',"
		mySQL = mySQL & "SpecModel ='" & G_objService.SB_FormatSQLString(strSpecModel) & "',"
		mySQL = mySQL & "RalUnitTypeNo ='" & G_objService.SB_FormatSQLString(strRalUnitTypeNo) & "',"
		mySQL = mySQL & "Qty1 =" & cQty1 & ","
		mySQL = mySQL & "UnitTypeNo1 ='" & G_objService.SB_FormatSQLString(strUnitTypeNo1) & "',"
		mySQL = mySQL & "Qty2 =" & cQty2 & ","
		mySQL = mySQL & "UnitTypeNo2 ='" & G_objService.SB_FormatSQLString(strUnitTypeNo2) & "',"
		mySQL = mySQL & "CurrencyTypeNo ='" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
		mySQL = mySQL & "DestCountryNo ='" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
		' The last column has no trailing comma. A column added after it must move the comma here,
		' or the statement is malformed.
		mySQL = mySQL & "CargoSourceNo ='" & G_objService.SB_FormatSQLString(strCargoSourceNo) & "'"

		' For a cleared object the key is -1, so the statement targets CusDetailID =-1.
		mySQL = mySQL & " Where CusDetailID =" & lCusDetailID

		GetUpdateSQL = mySQL

	End Function

	''' <summary>
	''' Builds one INSERT of every column except CusDetailID, whose new value SaveToDB reads back
	''' from DB_GetInsertID. The column list and the value list are built separately and matched
	''' only by position. A column added, removed or moved in one list must change in the other at
	''' the same place.
	''' </summary>
	Public Function GetInsertSQL() As String
		Dim mySQL As String
		mySQL = "Insert Into SvcCusDetail ("

		mySQL = mySQL & "CusBillID,"
		mySQL = mySQL & "CargoNo,"
		mySQL = mySQL & "UnitPrice,"
		mySQL = mySQL & "Amount,"
		mySQL = mySQL & "TolAmount,"
		mySQL = mySQL & "CargoNameE,"
		mySQL = mySQL & "MatnrNo,"
		mySQL = mySQL & "RalUnitPrice,"
		mySQL = mySQL & "RalQty,"
		mySQL = mySQL & "PerUnitPrice,"
		mySQL = mySQL & "PerTotalAmount,"
		mySQL = mySQL & "HSCODE,"
		mySQL = mySQL & "OrderQty,"
		mySQL = mySQL & "ShippedQty,"
		mySQL = mySQL & "NoTransQty,"
		mySQL = mySQL & "OrderWT,"
		mySQL = mySQL & "OrderVol,"
		mySQL = mySQL & "UnitType,"
		mySQL = mySQL & "CargoName,"
		mySQL = mySQL & "GRemarks,"
		mySQL = mySQL & "MakingDate,"
		mySQL = mySQL & "MakingPersonNo,"
		mySQL = mySQL & "LatestDate,"
		mySQL = mySQL & "LatestPersonNo,"
		mySQL = mySQL & "OrderNetWT,"
		mySQL = mySQL & "Batch,"
		mySQL = mySQL & "ProductionDate,"
		mySQL = mySQL & "ExpiryDate,"
		mySQL = mySQL & "POSONo,"
		mySQL = mySQL & "OutQty,"
		mySQL = mySQL & "OutWT,"
		mySQL = mySQL & "OutVol,"
		mySQL = mySQL & "DNSNNo,"
		mySQL = mySQL & "OrgCountryNo,"
		mySQL = mySQL & "UNMark,"
		mySQL = mySQL & "CurrencyType,"
		mySQL = mySQL & "UNo,"
		mySQL = mySQL & "OMSOrderItemID,"
		mySQL = mySQL & "PackageNo,"
		mySQL = mySQL & "classNo,"
		mySQL = mySQL & "InvoCode,"
		mySQL = mySQL & "Exemption,"
		mySQL = mySQL & "tariff,"
		mySQL = mySQL & "increment,"
		mySQL = mySQL & "certificate,"
		mySQL = mySQL & "LineNum,"
		mySQL = mySQL & "RecNum,"
		mySQL = mySQL & "SpecModel,"
		mySQL = mySQL & "RalUnitTypeNo,"
		mySQL = mySQL & "Qty1,"
		mySQL = mySQL & "UnitTypeNo1,"
		mySQL = mySQL & "Qty2,"
		mySQL = mySQL & "UnitTypeNo2,"
		mySQL = mySQL & "CurrencyTypeNo,"
		mySQL = mySQL & "DestCountryNo,"
		mySQL = mySQL & "CargoSourceNo"
		mySQL = mySQL & ") Values("

		' Values follow the same quoting rules as GetUpdateSQL: numbers bare, strings through
		' SB_FormatSQLString inside quotes, and dates formatted as yyyy-MM-dd HH:mm:ss.
		mySQL = mySQL & lCusBillID & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		mySQL = mySQL & cUnitPrice & ","
		mySQL = mySQL & cAmount & ","
		mySQL = mySQL & cTolAmount & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strCargoNameE) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strMatnrNo) & "',"
		mySQL = mySQL & cRalUnitPrice & ","
		mySQL = mySQL & cRalQty & ","
		mySQL = mySQL & cPerUnitPrice & ","
		mySQL = mySQL & cPerTotalAmount & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strHSCODE) & "',"
		mySQL = mySQL & cOrderQty & ","
		mySQL = mySQL & cShippedQty & ","
		mySQL = mySQL & cNoTransQty & ","
		mySQL = mySQL & cOrderWT & ","
		mySQL = mySQL & cOrderVol & ","
		mySQL = mySQL & lUnitType & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strGRemarks) & "',"
		' A cleared MakingDate is stored as '1900-01-01 00:00:00', since ClearData sets the date
		' fields to that day at midnight.
		mySQL = mySQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		mySQL = mySQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		mySQL = mySQL & cOrderNetWT & ","
		mySQL = mySQL & cBatch & ","
		mySQL = mySQL & "'" & Format(dtProductionDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "'" & Format(dtExpiryDate, "yyyy-MM-dd HH:mm:ss") & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strPOSONo) & "',"
		mySQL = mySQL & cOutQty & ","
		mySQL = mySQL & cOutWT & ","
		mySQL = mySQL & cOutVol & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strDNSNNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strOrgCountryNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strUNMark) & "',"
		mySQL = mySQL & lCurrencyType & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strUNo) & "',"
		mySQL = mySQL & lOMSOrderItemID & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strPackageNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strclassNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strExemption) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strtariff) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strincrement) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strcertificate) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strLineNum) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strRecNum) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strSpecModel) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strRalUnitTypeNo) & "',"
		mySQL = mySQL & cQty1 & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strUnitTypeNo1) & "',"
		mySQL = mySQL & cQty2 & ","
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strUnitTypeNo2) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strCurrencyTypeNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strDestCountryNo) & "',"
		mySQL = mySQL & "'" & G_objService.SB_FormatSQLString(strCargoSourceNo) & "'"
		mySQL = mySQL & ")"

		GetInsertSQL = mySQL
	End Function

	''' <summary>
	''' Resets every column field and also the key and the status, so afterwards the object is a
	''' blank new row. G_objService and strErrorMsg are not touched, so the instance can be reused
	''' on the same connection.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		' Status and key are reset together, so the next SaveToDB inserts instead of updating
		' whatever row was last loaded.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
		lCusDetailID = -1
		lCusBillID = -1
		strCargoNo = ""
		cUnitPrice = 0
		cAmount = 0
		cTolAmount = 0
		strCargoNameE = ""
		strMatnrNo = ""
		cRalUnitPrice = 0
		cRalQty = 0
		cPerUnitPrice = 0
		cPerTotalAmount = 0
		strHSCODE = ""
		cOrderQty = 0
		cShippedQty = 0
		cNoTransQty = 0
		cOrderWT = 0
		cOrderVol = 0
		lUnitType = 0
		strCargoName = ""
		strGRemarks = ""
		' The string literal is converted to a Date on assignment, giving midnight of that day.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		dtLatestDate = "1900-01-01"
		strLatestPersonNo = ""
		cOrderNetWT = 0
		cBatch = 0
		dtProductionDate = "1900-01-01"
		dtExpiryDate = "1900-01-01"
		strPOSONo = ""
		cOutQty = 0
		cOutWT = 0
		cOutVol = 0
		strDNSNNo = ""
		strOrgCountryNo = ""
		strUNMark = ""
		lCurrencyType = 0
		strUNo = ""
		' This clears to -1, like lCusBillID, rather than to the 0 used for lUnitType and
		' lCurrencyType.
		lOMSOrderItemID = -1
		strPackageNo = ""
		strclassNo = ""
		strInvoCode = ""
		strExemption = ""
		strtariff = ""
		strincrement = ""
		strcertificate = ""
		strLineNum = ""
		strRecNum = ""
		strSpecModel = ""
		strRalUnitTypeNo = ""
		cQty1 = 0
		strUnitTypeNo1 = ""
		cQty2 = 0
		strUnitTypeNo2 = ""
		strCurrencyTypeNo = ""
		strDestCountryNo = ""
		strCargoSourceNo = ""

	End Sub


	''' <summary>
	''' New's defaults are exactly ClearData's, so changing a default in ClearData also changes what
	''' a fresh object holds.
	''' </summary>
	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub

	''' <summary>
	''' Called by every column setter after a real change. Only OBJSYNC moves, to OBJMODI. OBJNEW
	''' stays new, so edits made before the first save still end in an INSERT. OBJMODI is already
	''' marked changed, and OBJEMPTY is left for SaveToDB to reject. Any status not listed is also
	''' left unchanged.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJNEW
				'NOTHING
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJMODI
				'NOTHING
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJSYNC
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJMODI
			Case CalvoBex.SysConst.SysObjStatusConstants.OBJEMPTY
				'NOTHING
		End Select
	End Sub

End Class
