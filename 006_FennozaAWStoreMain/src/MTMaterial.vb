' Holds one row of the MTMaterial table in private fields, loads it by MaterialNo, and writes it
' back with generated SQL. The lObjStatus field ties the methods together: ClearData and the
' constructor set OST_New, a successful LoadFromDB sets OST_Normal, and property setters move
' OST_Normal to OST_Changed through ChangeObjStatus. SaveToDB uses that status to choose between
' an INSERT, an UPDATE or no work, then returns the status to OST_Normal. Every database call goes
' through G_objService, which SetService must set to a connected server first. Failures are
' reported by returning False and leaving text in strErrorMsg rather than by raising.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst

Public Class MTMaterial

	''' <summary>
	''' Drives SaveToDB: OST_New inserts, OST_Changed updates, OST_Normal does nothing, and any
	''' other value is rejected as an error.
	''' </summary>
	Dim lObjStatus As SysObjStatusConstants '对象状态

	''' <summary>
	''' Read through ErrorMessage. Fixed messages overwrite it, while the error handlers append
	''' ErrorToString() to it. ClearData does not reset it, so text from an earlier call can still
	''' be present.
	''' </summary>
	Dim strErrorMsg As String			'错误描述

	'对象属性变量
	Dim strMaterialNo As String '物料编号
	Dim strMaterialNameC As String '物料中文名称
	Dim strMaterialNameE As String '物料英文名称
	Dim strRemberCode As String '助记符
	Dim lUnitType As Integer '单位类别
	Dim cUnitPrice As Decimal '平均单价
	Dim strStyleName As String '物料型号
	Dim lValidFlag As Integer '有效标识
	Dim lDeleteFlag As Integer '删除标识
	Dim strNote As String '备注说明
	Dim lSubLevel As Integer '子层数
	Dim strFatherNo As String '父编码
	Dim strStandarCode As String '商品标准码
	Dim strBuyerCode As String '采购组织编码
	Dim strVendorCode As String '供应商编码
	Dim strTraderCode As String '交易组织编码
	Dim lAlertMax As Integer '库存上限
	Dim lAlertMin As Integer '库存下限
	Dim strMaterialBarCode As String '物料条码
	Dim strLableName As String '标签名称
	Dim lMaterialType As Integer
	Dim lKeepDay As Integer '保质期[天]
	Dim lKeepTempliture As Integer '保存温度
	Dim lMixPackageType As Integer
	''' <summary>
	''' Starts in OST_New with empty strings and zeros, so a first SaveToDB attempts an INSERT.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub
	''' <summary>
	''' The server is stored only if it reports a live connection. Otherwise G_objService keeps its
	''' previous value and the call returns False.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function


	'外部属性定义
	Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Assigns without calling ChangeObjStatus, so a caller can force a state directly. For
			' example, setting OST_New makes the next SaveToDB insert instead of update.
			If lObjStatus <> Value Then lObjStatus = Value
		End Set
	End Property

	ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	Property MaterialNo() As String '物料编号
		Get
			MaterialNo = strMaterialNo
		End Get
		Set(ByVal Value As String)
			' Unlike the other setters, this one does not call ChangeObjStatus, so changing the
			' key leaves the status unchanged. On an OST_Normal object, SaveToDB then writes
			' nothing. On an OST_Changed object, the UPDATE targets the row with the new key.
			strMaterialNo = Value
		End Set
	End Property

	Property MaterialNameC() As String '物料中文名称
		Get
			MaterialNameC = strMaterialNameC
		End Get
		Set(ByVal Value As String)
			' The object is marked only on a real change, so assigning the loaded value back keeps
			' OST_Normal and SaveToDB skips the write. In VB, Nothing and "" compare equal here.
			If strMaterialNameC <> Value Then
				strMaterialNameC = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property MaterialNameE() As String '物料英文名称
		Get
			MaterialNameE = strMaterialNameE
		End Get
		Set(ByVal Value As String)
			If strMaterialNameE <> Value Then
				strMaterialNameE = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property RemberCode() As String '助记符
		Get
			RemberCode = strRemberCode
		End Get
		Set(ByVal Value As String)
			If strRemberCode <> Value Then
				strRemberCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property UnitType() As Integer '单位类别
		Get
			UnitType = lUnitType
		End Get
		Set(ByVal Value As Integer)
			If lUnitType <> Value Then
				lUnitType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property UnitPrice() As Decimal '平均单价
		Get
			UnitPrice = cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			' Decimal comparison: setting 12.50 over a stored 12.5 counts as equal and leaves the
			' status unchanged.
			If cUnitPrice <> Value Then
				cUnitPrice = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property StyleName() As String '物料型号
		Get
			StyleName = strStyleName
		End Get
		Set(ByVal Value As String)
			If strStyleName <> Value Then
				strStyleName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property ValidFlag() As Integer '有效标识
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			If lValidFlag <> Value Then
				lValidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property DeleteFlag() As Integer '删除标识
		Get
			DeleteFlag = lDeleteFlag
		End Get
		Set(ByVal Value As Integer)
			If lDeleteFlag <> Value Then
				lDeleteFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property Note() As String '备注说明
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

	Property SubLevel() As Integer '子层数
		Get
			SubLevel = lSubLevel
		End Get
		Set(ByVal Value As Integer)
			If lSubLevel <> Value Then
				lSubLevel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property FatherNo() As String '父编码
		Get
			FatherNo = strFatherNo
		End Get
		Set(ByVal Value As String)
			If strFatherNo <> Value Then
				strFatherNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property StandarCode() As String '商品标准码
		Get
			StandarCode = strStandarCode
		End Get
		Set(ByVal Value As String)
			If strStandarCode <> Value Then
				strStandarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property BuyerCode() As String '采购组织编码
		Get
			BuyerCode = strBuyerCode
		End Get
		Set(ByVal Value As String)
			If strBuyerCode <> Value Then
				strBuyerCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property VendorCode() As String '供应商编码
		Get
			VendorCode = strVendorCode
		End Get
		Set(ByVal Value As String)
			If strVendorCode <> Value Then
				strVendorCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property TraderCode() As String '交易组织编码
		Get
			TraderCode = strTraderCode
		End Get
		Set(ByVal Value As String)
			If strTraderCode <> Value Then
				strTraderCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property AlertMax() As Integer '库存上限
		Get
			AlertMax = lAlertMax
		End Get
		Set(ByVal Value As Integer)
			If lAlertMax <> Value Then
				lAlertMax = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property AlertMin() As Integer '库存下限
		Get
			AlertMin = lAlertMin
		End Get
		Set(ByVal Value As Integer)
			If lAlertMin <> Value Then
				lAlertMin = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property MaterialBarCode() As String '物料条码
		Get
			MaterialBarCode = strMaterialBarCode
		End Get
		Set(ByVal Value As String)
			If strMaterialBarCode <> Value Then
				strMaterialBarCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property LableName() As String '标签名称
		Get
			LableName = strLableName
		End Get
		Set(ByVal Value As String)
			If strLableName <> Value Then
				strLableName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property MaterialType() As Integer
		Get
			MaterialType = lMaterialType
		End Get
		Set(ByVal Value As Integer)
			If lMaterialType <> Value Then
				lMaterialType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property KeepDay() As Integer '保质期[天]
		Get
			KeepDay = lKeepDay
		End Get
		Set(ByVal Value As Integer)
			If lKeepDay <> Value Then
				lKeepDay = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property KeepTempliture() As Integer '保存温度
		Get
			KeepTempliture = lKeepTempliture
		End Get
		Set(ByVal Value As Integer)
			If lKeepTempliture <> Value Then
				lKeepTempliture = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Property MixPackageType() As Integer
		Get
			MixPackageType = lMixPackageType
		End Get
		Set(ByVal Value As Integer)
			If lMixPackageType <> Value Then
				lMixPackageType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'外部方法定义
	'----载入数据
	Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
		On Error GoTo L1

		' With no argument, the key already held by the object is reloaded. If both are empty, the
		' call fails before touching the database and strErrorMsg is left untouched.
		If strKey = "" Then strKey = strMaterialNo
		If strKey = "" Then Return False '没有编号
		LoadFromDB = False

		If G_objService.DB_IsConnect() Then

			' LoadDataFromDB fills every field. If it returns False (no row or a read error),
			' control goes to L1, which wipes the fields.
			If Me.LoadDataFromDB(strKey) Then
				strMaterialNo = strKey
				LoadFromDB = True
			Else
				GoTo L1
			End If

		Else
			' Overwrites, not appends, so this message replaces any earlier text before L1 adds
			' the error description.
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' Reached only after a successful read, so a freshly loaded object saves nothing until a
		' property really changes.
		lObjStatus = SysObjStatusConstants.OST_Normal
		Exit Function

' Every failure path, whether a runtime error or a GoTo, clears all fields and resets the status
' to OST_New. The object's previous contents are therefore lost even when only the new load
' failed.
L1:
		Call Me.ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	'----拷贝数据从数据库
	Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
		' Turns a stored row into a template for a new record by loading it and then marking it
		' OST_New. Example: load "A", call CopyFromDB, set MaterialNo to "B", then SaveToDB
		' inserts "B" with A's values. Because the key setter leaves the status alone, it stays
		' OST_New.
		If strKey = "" Then strKey = strMaterialNo
		If strKey = "" Then
			Return (False) '没有编号
		Else
			' A shortcut for when the same key is already loaded and unedited. With OST_Changed,
			' the row is reread instead, which discards the unsaved edits.
			If strKey = strMaterialNo And lObjStatus = SysObjStatusConstants.OST_Normal Then
				lObjStatus = SysObjStatusConstants.OST_New
				Return True
			Else
				If Me.LoadFromDB(strKey) Then
					lObjStatus = SysObjStatusConstants.OST_New
					Return True
				Else
					Return False
				End If
			End If
		End If
	End Function

	'----保存数据到数据库
	Public Function SaveToDB() As Boolean
		On Error GoTo L1

		If G_objService.DB_IsConnect() Then
			' Any runtime error inside these branches, including one raised by CheckKeyExist,
			' lands in L1 and returns False.
			Select Case lObjStatus
				' Inserting requires the key to be absent from the table. If CheckKeyExist finds a
				' row, SaveToDB exits at once with a replaced message and does not go through L1.
				Case SysObjStatusConstants.OST_New '新增状态下保存：执行插入记录操作

					'检查编号是否已经存在
					If CheckKeyExist(strMaterialNo) Then
						SaveToDB = False
						strErrorMsg = "保存失败: 当前编号的记录已经存在!"
						Exit Function
					End If

					'执行插入记录的SQL语句
					Dim strSQL As String
					strSQL = GetInsertSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						' Resetting to OST_Normal makes a second SaveToDB a no-op instead of a
						' duplicate INSERT that the key check would reject.
						lObjStatus = SysObjStatusConstants.OST_Normal
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If

				Case SysObjStatusConstants.OST_Changed '已修改状态下保存：执行更新记录操作

					'执行更新记录的SQL语句
					Dim strSQL As String
					' The UPDATE writes every column, not only the ones that changed, and matches
					' the row by the current strMaterialNo.
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.OST_Normal
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If

				Case SysObjStatusConstants.OST_Normal '正常状态下保存：不做任何操作

					SaveToDB = True

				' Covers OST_None and any other value; ChangeObjStatus never moves the object out
				' of these.
				Case Else '其他的对象状态：返回错误

					strErrorMsg = "当前对象状态错误!"
					GoTo L1

			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Exit Function

' Only the error text and the return value change here. Field values and status stay as they were
' before the failed save.
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	'----删除当前记录
	Public Function Delete(Optional ByVal strKey As String = "") As Boolean
		On Error GoTo L1
		' An explicit key can differ from the loaded one. Example: with "A" loaded, Delete("B")
		' removes row B but still clears this object's fields through ClearData.
		If strKey = "" Then strKey = strMaterialNo
		If strKey = "" Then
			Delete = False '没有编号
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		Delete = False

		Dim strSQL As String

		If G_objService.DB_IsConnect() = True Then
			' strSQL is still Nothing at this point, and concatenating it acts as an empty string.
			strSQL = strSQL & "Delete MTMaterial Where MaterialNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' ClearData below sets OST_New again, so after a delete the object is ready to
				' insert a new record.
				lObjStatus = SysObjStatusConstants.OST_New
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

		Call ClearData()
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	'---- 清除目前类中的所有数据
	Public Sub ClearData()

		' OST_New is set first, so the cleared object will INSERT on its next save rather than
		' UPDATE a row.
		lObjStatus = SysObjStatusConstants.OST_New

		'Member变量初始化
		strMaterialNo = ""
		strMaterialNameC = ""
		strMaterialNameE = ""
		strRemberCode = ""
		lUnitType = 0
		cUnitPrice = 0
		strStyleName = ""
		lValidFlag = 0
		lDeleteFlag = 0
		strNote = ""
		lSubLevel = 0
		strFatherNo = ""
		strStandarCode = ""
		strBuyerCode = ""
		strVendorCode = ""
		strTraderCode = ""
		lAlertMax = 0
		lAlertMin = 0
		strMaterialBarCode = ""
		strLableName = ""
		lMaterialType = 0
		lKeepDay = 0
		lKeepTempliture = 0
		lMixPackageType = 0

	End Sub

	'内部方法定义（私有方法）
	Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
		' Fills the fields from the single row whose MaterialNo equals strKey. It returns True
		' only if a row was found and every column was read without error.
		On Error GoTo L0

		'执行查询的SQL语句
		Dim objRs As ADODB.Recordset
		Dim strSQL As String

		strSQL = "Select * From MTMaterial Where MaterialNo = '" & G_objService.SB_FormatSQLString(strKey) & "'"
		objRs = G_objService.DB_ExecSelectSQL(strSQL, False)

		'检查是否有记录
		If objRs.EOF Then
			' When no row matches, the fields are left untouched. LoadFromDB is what clears them
			' afterwards.
			LoadDataFromDB = False
			objRs.Close()
			Exit Function
		End If
		LoadDataFromDB = True

		'数据载入
		strMaterialNo = strKey '物料编号
		' String columns pass through SB_MyTrim and numeric ones through SB_MyVal before
		' assignment. The column names match those written by GetInsertSQL and GetUpdateSQL.
		strMaterialNameC = G_objService.SB_MyTrim(objRs.Fields("MaterialNameC").Value) '物料中文名称
		strMaterialNameE = G_objService.SB_MyTrim(objRs.Fields("MaterialNameE").Value) '物料英文名称
		strRemberCode = G_objService.SB_MyTrim(objRs.Fields("RemberCode").Value) '助记符
		lUnitType = G_objService.SB_MyVal(objRs.Fields("UnitType").Value) '单位类别
		cUnitPrice = G_objService.SB_MyVal(objRs.Fields("UnitPrice").Value) '平均单价
		strStyleName = G_objService.SB_MyTrim(objRs.Fields("StyleName").Value) '物料型号
		lValidFlag = G_objService.SB_MyVal(objRs.Fields("ValidFlag").Value) '有效标识
		lDeleteFlag = G_objService.SB_MyVal(objRs.Fields("DeleteFlag").Value) '删除标识
		strNote = G_objService.SB_MyTrim(objRs.Fields("Note").Value) '备注说明
		lSubLevel = G_objService.SB_MyVal(objRs.Fields("SubLevel").Value) '子层数
		strFatherNo = G_objService.SB_MyTrim(objRs.Fields("FatherNo").Value) '父编码
		strStandarCode = G_objService.SB_MyTrim(objRs.Fields("StandarCode").Value) '商品标准码
		strBuyerCode = G_objService.SB_MyTrim(objRs.Fields("BuyerCode").Value) '采购组织编码
		strVendorCode = G_objService.SB_MyTrim(objRs.Fields("VendorCode").Value) '供应商编码
		strTraderCode = G_objService.SB_MyTrim(objRs.Fields("TraderCode").Value) '交易组织编码
		lAlertMax = G_objService.SB_MyVal(objRs.Fields("AlertMax").Value) '库存上限
		lAlertMin = G_objService.SB_MyVal(objRs.Fields("AlertMin").Value) '库存下限
		strMaterialBarCode = G_objService.SB_MyTrim(objRs.Fields("MaterialBarCode").Value) '物料条码
		strLableName = G_objService.SB_MyTrim(objRs.Fields("LableName").Value) '标签名称
		lMaterialType = G_objService.SB_MyVal(objRs.Fields("MaterialType").Value)
		lKeepDay = G_objService.SB_MyVal(objRs.Fields("KeepDay").Value) '保质期[天]
		lKeepTempliture = G_objService.SB_MyVal(objRs.Fields("KeepTempliture").Value) '保存温度
		lMixPackageType = G_objService.SB_MyVal(objRs.Fields("MixPackageType").Value)
		objRs.Close()
		Exit Function

L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		' Guarded close: the recordset may be Nothing if the query itself failed, or already
		' closed if the error came after Close.
		If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then objRs.Close()
		Return False
	End Function

	'----根据各个属性的内容生成更新记录的SQL语句
	Private Function GetUpdateSQL() As String
		' Builds "Update MTMaterial Set col=value,... Where MaterialNo='key'". String values are
		' quoted after SB_FormatSQLString, and numbers are appended unquoted in their default
		' string form.
		Dim strRet As String

		strRet = "Update MTMaterial Set "
		strRet = strRet & "MaterialNameC='" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
		strRet = strRet & "MaterialNameE='" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
		strRet = strRet & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		strRet = strRet & "UnitType=" & lUnitType & ","
		strRet = strRet & "UnitPrice=" & cUnitPrice & ","
		strRet = strRet & "StyleName='" & G_objService.SB_FormatSQLString(strStyleName) & "',"
		strRet = strRet & "ValidFlag=" & lValidFlag & ","
		strRet = strRet & "DeleteFlag=" & lDeleteFlag & ","
		strRet = strRet & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strRet = strRet & "SubLevel=" & lSubLevel & ","
		strRet = strRet & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strRet = strRet & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strRet = strRet & "BuyerCode='" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
		strRet = strRet & "VendorCode='" & G_objService.SB_FormatSQLString(strVendorCode) & "',"
		strRet = strRet & "TraderCode='" & G_objService.SB_FormatSQLString(strTraderCode) & "',"
		strRet = strRet & "AlertMax=" & lAlertMax & ","
		strRet = strRet & "AlertMin=" & lAlertMin & ","
		strRet = strRet & "MaterialBarCode='" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "',"
		strRet = strRet & "LableName='" & G_objService.SB_FormatSQLString(strLableName) & "',"
		strRet = strRet & "MaterialType=" & lMaterialType & ","
		strRet = strRet & "KeepDay=" & lKeepDay & ","
		strRet = strRet & "KeepTempliture=" & lKeepTempliture & ","
		' The last column has no trailing comma. Adding a column after it requires moving the
		' comma, or the statement becomes invalid.
		strRet = strRet & "MixPackageType=" & lMixPackageType & ""
		strRet = strRet & " Where MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "'"
		Return strRet
	End Function
	'----根据各个属性的内容生成插入新记录的SQL语句
	Private Function GetInsertSQL() As String
		' The column list and the Values list are positional, so both must keep the same order and
		' count (24 columns each).
		Dim strRet As String
		strRet = "Insert Into MTMaterial ("
		strRet = strRet & "MaterialNo,"
		strRet = strRet & "MaterialNameC,"
		strRet = strRet & "MaterialNameE,"
		strRet = strRet & "RemberCode,"
		strRet = strRet & "UnitType,"
		strRet = strRet & "UnitPrice,"
		strRet = strRet & "StyleName,"
		strRet = strRet & "ValidFlag,"
		strRet = strRet & "DeleteFlag,"
		strRet = strRet & "Note,"
		strRet = strRet & "SubLevel,"
		strRet = strRet & "FatherNo,"
		strRet = strRet & "StandarCode,"
		strRet = strRet & "BuyerCode,"
		strRet = strRet & "VendorCode,"
		strRet = strRet & "TraderCode,"
		strRet = strRet & "AlertMax,"
		strRet = strRet & "AlertMin,"
		strRet = strRet & "MaterialBarCode,"
		strRet = strRet & "LableName,"
		strRet = strRet & "MaterialType,"
		strRet = strRet & "KeepDay,"
		strRet = strRet & "KeepTempliture,"
		strRet = strRet & "MixPackageType"
		strRet = strRet & ") Values("
		' Only text columns are wrapped in quotes; numeric fields are appended bare, e.g.
		' lUnitType = 3 gives "3,".
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMaterialNameC) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMaterialNameE) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
		strRet = strRet & lUnitType & ","
		strRet = strRet & cUnitPrice & ","
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strStyleName) & "',"
		strRet = strRet & lValidFlag & ","
		strRet = strRet & lDeleteFlag & ","
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strRet = strRet & lSubLevel & ","
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strVendorCode) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strTraderCode) & "',"
		strRet = strRet & lAlertMax & ","
		strRet = strRet & lAlertMin & ","
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strMaterialBarCode) & "',"
		strRet = strRet & "'" & G_objService.SB_FormatSQLString(strLableName) & "',"
		' ToString here produces the same text as the implicit conversion used for the other
		' integers.
		strRet = strRet & lMaterialType.ToString & ","
		strRet = strRet & lKeepDay & ","
		strRet = strRet & lKeepTempliture & ","
		strRet = strRet & lMixPackageType & ""
		strRet = strRet & ")"

		Return strRet
	End Function

	'---- 设置类为缺省新建状态
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub
	'----将状态设置为已改状态
	Private Sub ChangeObjStatus()
		' Only OST_Normal changes, to OST_Changed. An OST_New object stays new, so edits before
		' the first save still INSERT, and OST_None stays rejected by SaveToDB.
		Select Case lObjStatus
			Case SysObjStatusConstants.OST_New
			Case SysObjStatusConstants.OST_Changed
			Case SysObjStatusConstants.OST_Normal
				lObjStatus = SysObjStatusConstants.OST_Changed
			Case SysObjStatusConstants.OST_None
		End Select
	End Sub
	'----检查Key值是否已经存在
	Private Function CheckKeyExist(ByVal strNo As String) As Boolean
		Dim objRs As ADODB.Recordset
		' Any returned row, even one, means the key is taken. The match is done by the database on
		' the formatted key string.
		objRs = G_objService.DB_ExecSelectSQL("Select MaterialNo From MTMaterial Where MaterialNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
		If objRs.EOF Then
			Return False
		Else
			Return True
		End If
	End Function

End Class
