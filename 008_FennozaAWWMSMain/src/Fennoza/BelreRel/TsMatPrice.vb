' Maps one row of the TsMatPrice table to an object that can load, insert, update, delete and
' approve that row through G_objService. Setters mark changes through ChangeObjStatus, and
' lObjStatus then decides what SaveToDB sends: an INSERT for NEW, an UPDATE for MODIFIED, and
' nothing for UNCHANGE. LoadDataFromDB fills the fields straight from a recordset, and
' GetInsertSQL and GetUpdateSQL build the statements from the same fields. Every database method
' reads G_objService, which SetService assigns, so a connected server has to be in place before
' loading, saving or deleting.
Option Strict Off
Option Explicit On
Imports Fennoza.AWWMSMain
Imports ADODB
Namespace Global.Fennoza.BelreRel
Public Class TsMatPrice
	Inherits CalvoBex.SysBaseCargo

	'类成员定义-----------------------------------------------------------------
	'在此定义类的对象成员变量

	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Failure paths append ErrorToString() to this text, and no method here empties it first, so
	''' text from earlier failures stays ahead of later messages.
	''' </summary>
	Private strErrorMsg As String	  		    '错误信息描述


	''' <summary>
	''' A value of -1 means no database row; SaveToDB replaces it with the key returned by the
	''' insert.
	''' </summary>
	Private lTsMatPriceID As Integer '报价编号
	Private lTsMatCustomerID As Integer '所属客户编号
	Private strPriMaterialNo As String '物料号
	Private strPriCustomerNo As String '客户号
	Private strNote As String '备注
	Private lValidFlag As Integer '是否有效
	Private dtValidFromDate As Date '有效期从
	Private dtValidToDate As Date '有效期到
	Private cPriUnitPrice As Decimal '单价
	Private cPriceMin As Decimal '限价
	Private strSaleMode As String '销售方式
	Private dtMakingDate As Date '建立日期
	Private strMakingPersonNo As String '建立人工号
	Private dtLatestDate As Date '最后更新日期
	Private strLatestPersonNo As String '最后更新人工号
	Private lConfirmFlag As Integer '是否审核过
	Private dtConfirmDate As Date '审核日期
	Private strConfirmPersonNo As String '审核人工号

	Public Sub New()
		'默认函数
		SetDefaultNew()
	End Sub

	''' <summary>
	''' When the server is not connected, G_objService keeps its earlier value and False is
	''' returned.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		'建立与服务器的联结
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If

	End Function


	'属性定义-------------------------------------------------------------------
	'对象状态编码
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' This setter does not call ChangeObjStatus, so a caller can force SaveToDB onto the
			' insert or update path directly.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	'错误信息描述
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	'报价编号
	Public Property TsMatPriceID() As Integer
		Get
			' The ID setter does not call ChangeObjStatus, so changing only the ID does not make
			' SaveToDB write anything.
			TsMatPriceID = lTsMatPriceID
		End Get
		Set(ByVal Value As Integer)
			'给属性赋值时可进行检查并触发对象事件
			lTsMatPriceID = Value
		End Set
	End Property

	'所属客户编号
	Public Property TsMatCustomerID() As Integer
		Get
			TsMatCustomerID = lTsMatCustomerID
		End Get
		Set(ByVal Value As Integer)
			'给属性赋值时可进行检查并触发对象事件
			If lTsMatCustomerID <> Value Then
				lTsMatCustomerID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'物料号
	Public Property PriMaterialNo() As String
		Get
			PriMaterialNo = strPriMaterialNo
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strPriMaterialNo <> Value Then
				strPriMaterialNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'客户号
	Public Property PriCustomerNo() As String
		Get
			PriCustomerNo = strPriCustomerNo
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strPriCustomerNo <> Value Then
				strPriCustomerNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'备注
	Public Property Note() As String
		Get
			Note = strNote
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strNote <> Value Then
				strNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'是否有效
	Public Property ValidFlag() As Integer
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			'给属性赋值时可进行检查并触发对象事件
			If lValidFlag <> Value Then
				lValidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'有效期从
	Public Property ValidFromDate() As Date
		Get
			ValidFromDate = dtValidFromDate
		End Get
		Set(ByVal Value As Date)
			'给属性赋值时可进行检查并触发对象事件
			If dtValidFromDate <> Value Then
				dtValidFromDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'有效期到
	Public Property ValidToDate() As Date
		Get
			ValidToDate = dtValidToDate
		End Get
		Set(ByVal Value As Date)
			'给属性赋值时可进行检查并触发对象事件
			If dtValidToDate <> Value Then
				dtValidToDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'单价
	Public Property PriUnitPrice() As Decimal
		Get
			PriUnitPrice = cPriUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			'给属性赋值时可进行检查并触发对象事件
			If cPriUnitPrice <> Value Then
				cPriUnitPrice = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'限价
	Public Property PriceMin() As Decimal
		Get
			PriceMin = cPriceMin
		End Get
		Set(ByVal Value As Decimal)
			'给属性赋值时可进行检查并触发对象事件
			If cPriceMin <> Value Then
				cPriceMin = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'销售方式
	Public Property SaleMode() As String
		Get
			SaleMode = strSaleMode
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strSaleMode <> Value Then
				strSaleMode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'建立日期
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			'给属性赋值时可进行检查并触发对象事件
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'建立人工号
	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'最后更新日期
	Public Property LatestDate() As Date
		Get
			LatestDate = dtLatestDate
		End Get
		Set(ByVal Value As Date)
			'给属性赋值时可进行检查并触发对象事件
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'最后更新人工号
	Public Property LatestPersonNo() As String
		Get
			LatestPersonNo = strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'是否审核过
	Public Property ConfirmFlag() As Integer
		Get
			ConfirmFlag = lConfirmFlag
		End Get
		Set(ByVal Value As Integer)
			'给属性赋值时可进行检查并触发对象事件
			If lConfirmFlag <> Value Then
				lConfirmFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'审核日期
	Public Property ConfirmDate() As Date
		Get
			ConfirmDate = dtConfirmDate
		End Get
		Set(ByVal Value As Date)
			'给属性赋值时可进行检查并触发对象事件
			If dtConfirmDate <> Value Then
				dtConfirmDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'审核人工号
	Public Property ConfirmPersonNo() As String
		Get
			ConfirmPersonNo = strConfirmPersonNo
		End Get
		Set(ByVal Value As String)
			'给属性赋值时可进行检查并触发对象事件
			If strConfirmPersonNo <> Value Then
				strConfirmPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'方法定义-------------------------------------------------------------------
	'从数据库读入报价
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Any runtime error, including a missing G_objService, jumps to L1, which clears the
		' object.
		On Error GoTo L1
		Dim bResult As Boolean

		'检查状态和输入
		If lKey < 0 Then lKey = lTsMatPriceID
		' Example: LoadFromDB() on a new object turns lKey -1 into lTsMatPriceID, which ClearData
		' set to -1, so it returns False without touching the database or the error text.
		If lKey < 0 Then LoadFromDB = False : Exit Function

		'根据关键字读入对象各属性定义
		bResult = False
		If G_objService.DB_IsConnect Then
			' LoadDataFromDB writes the private fields directly, so loading never calls
			' ChangeObjStatus; the status is set once, below.
			If LoadDataFromDB(lKey) Then
				lTsMatPriceID = lKey
				bResult = True
			Else
				' A missing row also ends here, and the object is reset to a blank NEW record.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		'修改内部状态
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE

' The UNCHANGE assignment above runs only on success, because every failure jumps past it.
LoadFromDB = bResult
Exit Function

L1:
		' After a failed load the object holds defaults with status NEW, so a later SaveToDB would
		' insert a new row instead of updating.
		ClearData(False)		'清除对象
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	'从数据库中复制数据,复制数据后会从数据库"断开"
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean


		'检查状态和输入
		If lKey < 0 Then lKey = lTsMatPriceID
		' Same key rule as LoadFromDB: the default -1 falls back to the current ID, and a negative
		' result is rejected.
		If lKey < 0 Then CopyFromDB = False : Exit Function

		'根据关键字读入对象以前已经从数据库中读过
		If lKey = lTsMatPriceID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE Then
			' Example: an unedited object loaded with ID 42 and asked to copy 42 keeps its field
			' values, gets ID -1 and status NEW, and the next SaveToDB inserts it as a new row
			' with a new key.
			lTsMatPriceID = CLng(-1)
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
			CopyFromDB = True
			Exit Function
		End If

		'根据关键字读入对象各属性定义
		If LoadFromDB(lKey) Then
			' Detaches the freshly loaded data in the same way, so the object becomes an unsaved
			' copy of row lKey.
			lTsMatPriceID = CLng(-1)
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
			CopyFromDB = True
		Else
			' LoadFromDB has already cleared the object and set the error text.
			CopyFromDB = False
		End If

	End Function

	'把报价存入数据库
	Public Function SaveToDB() As Boolean
		On Error GoTo L2

		Dim strSQL As String

		If G_objService.DB_IsConnect Then
			'如果连接存在的话,则在以下情形执行更新SQL
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
					strSQL = GetInsertSQL()
					' The returned key replaces lTsMatPriceID even when it is not positive, and
					' any value of zero or less is treated as a failed insert.
					lTsMatPriceID = G_objService.DB_GetInsertID(strSQL, False)
					If lTsMatPriceID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE
						SaveToDB = True
						Exit Function
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_MODIFIED
					strSQL = GetUpdateSQL()
					' The UPDATE targets the current lTsMatPriceID, which for a MODIFIED object is
					' the key it was loaded with.
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE
						SaveToDB = True
						Exit Function
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE
					' Nothing has changed, so success is reported without any database call.
					SaveToDB = True
					Exit Function
				' DELETED and any other status end as an error.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If

Exit Function

L2:
		' Unlike the LoadFromDB failure path, the fields and status are kept, so the caller can
		' correct them and call SaveToDB again.
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	'从数据库删除
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		Dim strSQL As String

		'检查状态和输入
		If lKey < 0 Then lKey = lTsMatPriceID
		' This check, unlike the one in LoadFromDB, also sets an error message.
		If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function

		Delete = False
		If G_objService.DB_IsConnect Then
			' Approved rows are refused; SubCheckDelete supplies the message, and the result stays
			' False from the line above.
			If SubCheckDelete(lKey) = False Then Exit Function

			' The key may differ from the loaded ID; on success this object is reset anyway.
			strSQL = "Delete From TsMatPrice Where TsMatPriceID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then

				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
				Delete = True

			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' Runs only after a successful delete and leaves the object NEW with ID -1, so the next
		' SaveToDB inserts rather than updating a removed row.
		Call ClearData(False)
		Exit Function

L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	'从数据库读入
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0

		Dim rsTemp As ADODB.Recordset
		Dim strSQL As String
		Dim bResult As Boolean

		strSQL = "Select * From TsMatPrice Where TsMatPriceID = " & lKey
		rsTemp = G_objService.DB_ExecSelectSQL(strSQL, False)

		' No matching row returns False without an error message; LoadFromDB then clears the
		' object.
		If rsTemp.EOF Then
			bResult = False
			LoadDataFromDB = False
			rsTemp.Close()
			Exit Function
		Else
			bResult = True
		End If

		'读入主对象的属性
		lTsMatPriceID = G_objService.SB_MyVal(rsTemp.Fields("TsMatPriceID").Value)
		lTsMatCustomerID = G_objService.SB_MyVal(rsTemp.Fields("TsMatCustomerID").Value)
		strPriMaterialNo = G_objService.SB_MyTrim(rsTemp.Fields("PriMaterialNo").Value)
		strPriCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("PriCustomerNo").Value)
		strNote = G_objService.SB_MyTrim(rsTemp.Fields("Note").Value)
		lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
		dtValidFromDate = G_objService.DB_MyDate(rsTemp.Fields("ValidFromDate").Value)
		dtValidToDate = G_objService.DB_MyDate(rsTemp.Fields("ValidToDate").Value)
		cPriUnitPrice = G_objService.SB_MyVal(rsTemp.Fields("PriUnitPrice").Value)
		cPriceMin = G_objService.SB_MyVal(rsTemp.Fields("PriceMin").Value)
		strSaleMode = G_objService.SB_MyTrim(rsTemp.Fields("SaleMode").Value)
		dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LatestPersonNo").Value)
		lConfirmFlag = G_objService.SB_MyVal(rsTemp.Fields("ConfirmFlag").Value)
		dtConfirmDate = G_objService.DB_MyDate(rsTemp.Fields("ConfirmDate").Value)
		strConfirmPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("ConfirmPersonNo").Value)
		rsTemp.Close()


		LoadDataFromDB = bResult

		Exit Function
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		' rsTemp is Nothing if the error came before the select returned, so it is closed only
		' when it exists and is open.
		If Not rsTemp Is Nothing AndAlso rsTemp.State = ObjectStateEnum.adStateOpen Then rsTemp.Close()
	End Function

	'根据属性生成更新SQL语句
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		'生成更新SQL语句


		strSQL = "Update TsMatPrice Set "
		' Every column except the key is written, not just the changed ones, so the whole
		' in-memory state replaces the row.
		strSQL = strSQL & "TsMatCustomerID=" & lTsMatCustomerID & ","
		strSQL = strSQL & "PriMaterialNo='" & G_objService.SB_FormatSQLString(strPriMaterialNo) & "',"
		strSQL = strSQL & "PriCustomerNo='" & G_objService.SB_FormatSQLString(strPriCustomerNo) & "',"
		strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		' Dates are written as quoted text; the 1900-01-01 default becomes '1900-01-01 00:00:00'.
		strSQL = strSQL & "ValidFromDate='" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ValidToDate='" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' Decimals are joined as unquoted numeric literals using their default string form, for
		' example 12.5 becomes 12.5.
		strSQL = strSQL & "PriUnitPrice=" & cPriUnitPrice & ","
		strSQL = strSQL & "PriceMin=" & cPriceMin & ","
		strSQL = strSQL & "SaleMode='" & G_objService.SB_FormatSQLString(strSaleMode) & "',"
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' LatestDate is stamped with the current time, not dtLatestDate, so the LatestDate
		' property is ignored on save and the in-memory value stays old until the next load.
		strSQL = strSQL & "LatestDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
		strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
		' The WHERE clause uses lTsMatPriceID, so a MODIFIED object still holding -1 changes no
		' row.
		strSQL = strSQL & " Where TsMatPriceID=" & lTsMatPriceID

		GetUpdateSQL = strSQL
	End Function

	'根据属性生成插入SQL语句
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		'生成插入SQL语句

		strSQL = "Insert Into TsMatPrice ("
		' Seventeen columns, the key excluded because the database supplies it through
		' DB_GetInsertID; this order must match the values list below.
		strSQL = strSQL & "TsMatCustomerID,"
		strSQL = strSQL & "PriMaterialNo,"
		strSQL = strSQL & "PriCustomerNo,"
		strSQL = strSQL & "Note,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "ValidFromDate,"
		strSQL = strSQL & "ValidToDate,"
		strSQL = strSQL & "PriUnitPrice,"
		strSQL = strSQL & "PriceMin,"
		strSQL = strSQL & "SaleMode,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "LatestDate,"
		strSQL = strSQL & "LatestPersonNo,"
		strSQL = strSQL & "ConfirmFlag,"
		strSQL = strSQL & "ConfirmDate,"
		strSQL = strSQL & "ConfirmPersonNo"
		strSQL = strSQL & ") Values("
		' Values follow the column order above, so a new column has to be added here, to the
		' column list, to GetUpdateSQL, to LoadDataFromDB and to ClearData.
		strSQL = strSQL & lTsMatCustomerID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriMaterialNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriCustomerNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & lValidFlag & ","
		strSQL = strSQL & "'" & Format(dtValidFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtValidToDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & cPriUnitPrice & ","
		strSQL = strSQL & cPriceMin & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSaleMode) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' LatestDate is stamped with the current time here as well.
		strSQL = strSQL & "'" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		' ConfirmFlag is written as held, 0 after ClearData; MakeConfirm is the path that approves
		' an existing row.
		strSQL = strSQL & lConfirmFlag & ","
		strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "'"
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	'清除对象数据
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		'清除对象数据
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
		' -1 is the marker that LoadFromDB, CopyFromDB and Delete fall back to and reject.
		lTsMatPriceID = CLng(-1)
		lTsMatCustomerID = CLng(-1)
		strPriMaterialNo = ""
		strPriCustomerNo = ""
		strNote = ""
		' ValidFlag starts at 1 and ConfirmFlag at 0, so a new quote saved without changing
		' ConfirmFlag is stored as not yet approved.
		lValidFlag = 1
		' 1900-01-01 is the empty date; MakeConfirmCancel writes the same value back to
		' ConfirmDate.
		dtValidFromDate = CDate("1900-01-01")
		dtValidToDate = CDate("1900-01-01")
		cPriUnitPrice = CDec(0)
		cPriceMin = CDec(0)
		strSaleMode = ""
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		dtLatestDate = CDate("1900-01-01")
		strLatestPersonNo = ""
		lConfirmFlag = 0
		dtConfirmDate = CDate("1900-01-01")
		strConfirmPersonNo = ""

	End Sub

	'设置对象的缺省数值
	Private Sub SetDefaultNew()
		'清除对象数据
		Call ClearData(False)
	End Sub


	'对象事件响应函数-----------------------------------------------------------
	'状态改变
	Private Sub ChangeObjStatus()
		' Only UNCHANGE moves to MODIFIED; NEW stays NEW so an edited new object still inserts,
		' and DELETED is left as it is.
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
				'已触发的事件
				'发生状态未决定的事件
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_MODIFIED
				'已触发的事件
				'发生状态未决定的事件
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_UNCHANGE
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_MODIFIED
			Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_DELETED
				'已触发的事件
				'发生状态未决定的事件
		End Select
	End Sub


	'方法函数-------------------------------------------------------------------

	Public Function MakeConfirm(ByVal lMyTsMatPriceID As Integer) As Boolean
		Dim objTsMatPrice As TsMatPrice
		Dim strSQL As String

		' Reads through a separate instance, so this object's fields and status are left alone and
		' its own ConfirmFlag stays as it was until it is reloaded.
		objTsMatPrice = New TsMatPrice
		objTsMatPrice.SetService(G_objService)

		If objTsMatPrice.LoadFromDB(lMyTsMatPriceID) Then
			' A row is approved only when its stored flag equals the not-confirmed constant; any
			' other value ends as the already-approved error.
			If objTsMatPrice.ConfirmFlag = CalvoBex.SysConst.SysConfirmFlagConstants.SYS_NOT_CONFIRMED Then
				' Writes straight to the table, bypassing SaveToDB: the flag becomes 1, the date
				' comes from the database's GetDate(), and the approver is the current user number
				' from the system parameters.
				strSQL = "Update TsMatPrice Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & _
				G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(CalvoBex.SysConst.SysParaConstants.SYS_CURR_USERNO)) & _
				"' Where TsMatPriceID=" & lMyTsMatPriceID
				' When the update fails, False is returned without setting an error message.
				MakeConfirm = G_objService.DB_ExecUpdateSQL(strSQL, False)
			Else
				strErrorMsg = "此报价已审核，不可重复操作!"
				MakeConfirm = False
			End If
		Else
			' Replaces this object's error text with the load error instead of appending to it.
			strErrorMsg = objTsMatPrice.ErrorMessage
			MakeConfirm = False
		End If
	End Function

	Public Function MakeConfirmCancel(ByVal lMyTsMatPriceID As Integer) As Boolean
		Dim objTsMatPrice As TsMatPrice
		Dim strSQL As String

		objTsMatPrice = New TsMatPrice
		objTsMatPrice.SetService(G_objService)

		If objTsMatPrice.LoadFromDB(lMyTsMatPriceID) Then
			' Undoing an approval requires the confirmed value, and the update restores the
			' ClearData defaults: 0, 1900-01-01 and an empty approver.
			If objTsMatPrice.ConfirmFlag = CalvoBex.SysConst.SysConfirmFlagConstants.SYS_CONFIRMED Then
				strSQL = "Update TsMatPrice Set ConfirmFlag=0,ConfirmDate='1900-01-01',ConfirmPersonNo='' Where TsMatPriceID=" & lMyTsMatPriceID
				MakeConfirmCancel = G_objService.DB_ExecUpdateSQL(strSQL, False)
			Else
				strErrorMsg = "此报价未审核，不可取消!"
				MakeConfirmCancel = False
			End If
		Else
			strErrorMsg = objTsMatPrice.ErrorMessage
			MakeConfirmCancel = False
		End If
	End Function

	''' <summary>
	''' Returns False only when a row exists and its ConfirmFlag converts to a value above 0; for
	''' example, a flag of 1 blocks the delete with a message.
	''' </summary>
	Private Function SubCheckDelete(ByVal lMyTsMatPriceID As Integer) As Boolean
		Dim rs As Recordset
		Dim strSQL As String

		strSQL = "Select ConfirmFlag From TsMatPrice Where TsMatPriceID=" & lMyTsMatPriceID
		rs = G_objService.DB_ExecSelectSQL(strSQL, False)

		' A missing row passes the check, so Delete goes on to run a statement that removes
		' nothing.
		If (Not rs.EOF) Then
			If G_objService.SB_MyVal(rs.Fields("ConfirmFlag").Value) > 0 Then
				strErrorMsg = "此数据已审核，不可删除!"
				rs.Close()
				Return (False)
			End If
		End If

		' Reached when the row is absent or not approved; the recordset is closed on both exit
		' paths.
		rs.Close()
		Return (True)
	End Function

End Class
End Namespace
