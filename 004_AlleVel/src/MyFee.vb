' Holds one row of the MyFee table in memory and tracks whether it must be inserted, updated or
' left alone when saved. The data property setters call ChangeObjStatus, which moves a loaded
' (Original) record to Update, while a New record stays New. SaveToDB picks GetInsertSQL or
' GetUpdateSQL from that status. LoadFromDB fills the fields through LoadDataFromDB and marks them
' Original. Every database call goes through G_objService, which SetService (or other code) must
' set before any load, save or delete. The numbered check slots map to the columns Chk1Flag,
' Chk1PersonNo, Chk1Date, and the same again for slot 2.
Option Strict Off
Option Explicit On 
Public Class MyFee
	'本地业务状态变量定义
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' LoadFromDB, SaveToDB, LoadDataFromDB and Delete append to this text on failure, and no
	''' method here empties it, so text from earlier failures stays in front of new text.
	''' </summary>
	Private strErrorMsg As String

	'检查记录
	Private Structure TPMyOP
		''' <summary>
		''' One check slot, written to and read from the columns Chk{n}Flag, Chk{n}PersonNo and
		''' Chk{n}Date, where n is the slot number.
		''' </summary>
		Dim lChkFlag As Integer
		Dim strChkPersonNo As String
		Dim dtChkDate As Date
	End Structure
	''' <summary>
	''' Slot n, counted from 1, lives at index n - 1. The array stays unallocated until CheckArray
	''' runs.
	''' </summary>
	Private ArrayItem() As TPMyOP
	''' <summary>
	''' The number of usable check slots. It bounds the indexer checks and the SQL loops, and it
	''' stays 0 until CheckArray allocates the slots.
	''' </summary>
	Private lArrayCount As Integer = 0

	' 指针型变量定义
	' 业务属性型变量定义
	Private lMyFeeID As Integer '费用ID
	Private lAccountID As Integer '帐号ID
	Private lVoucherID As Integer '工单ID
	Private lMyFeeType As Integer '费用类型
	Private strFeeObjectNo As String '收费对象编号
	Private strFeeTypeNo As String '费用项目编号
	Private cUnit As Decimal '数量
	Private cUnitPrice As Decimal '单价
	Private cFeeAmount As Decimal '金额
	Private lCreditDebitType As Integer '借贷类型
	Private lCurrencyType As Integer '币种类型
	Private lAccountType As Integer '账户类型
	Private strInvoCode As String '收据(发票)编号
	Private lFeeStatus As Integer '状态
	Private strFeeNote As String '收费备注
	Private lFeePayType As Integer '支付方式
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtLatestDate As Date
	Private strLatestPersonNo As String
	Private strClassNo As String '所属班级编号
	Private strDepartmentNo As String '所属部门编号
	''' <summary>
	''' ClearData sets these five to -1. They are written to SQL as plain integers with no other
	''' handling.
	''' </summary>
	Private lOut1ID As Integer
	Private lOut2ID As Integer
	Private lOut3ID As Integer
	Private lOut4ID As Integer
	Private lOut5ID As Integer
	Private lOvrFlag As Integer '完成标识
	Private dtOvrDate As Date '完成操作时间
	Private strOvrPersonNo As String '完成操作人
	'----业务属性型变量定义区结束  
	'构造函数
	Public Sub New()
		' ClearData leaves the object New with MyFeeID -1. The check slots are not allocated here.
		Call SetDefaultNew() '设置默认的新数据
	End Sub

	''' <summary>
	''' Returns False and stores nothing unless objSvc reports an open connection. G_objService is
	''' not declared in this class, and every database method below depends on it.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		'传入连接服务器对象变量 
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	'业务对象状态属性
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			' 返回业务对象的状态
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Unlike the data setters, this one never calls ChangeObjStatus. Assigning Original or
			' Update here directly decides which branch SaveToDB takes.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Holds the accumulated text from strErrorMsg. It is only meaningful after a method has
	''' returned False.
	''' </summary>
	Public ReadOnly Property ErrorMessage() As String
		Get
			' 处理业务对象中的含义错误信息
			ErrorMessage = strErrorMsg
		End Get
	End Property

	''' <summary>
	''' Changing the ID does not change the status. A following SaveToDB in Update status writes the
	''' current fields to whatever row this ID names, and LoadFromDB() with no key loads that row.
	''' </summary>
	Public Property MyFeeID() As Integer
		Get
			MyFeeID = lMyFeeID
		End Get
		Set(ByVal Value As Integer)
			lMyFeeID = Value
		End Set
	End Property

	'业务属性输入写入属性定义

	' 帐号ID
	Public Property AccountID() As Integer
		Get
			' 处理业务逻辑
			AccountID = lAccountID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lAccountID <> Value Then
				' 写入业务逻辑
				lAccountID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 工单ID
	Public Property VoucherID() As Integer
		Get
			' 处理业务逻辑
			VoucherID = lVoucherID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lVoucherID <> Value Then
				' 写入业务逻辑
				lVoucherID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 费用类型
	Public Property MyFeeType() As Integer
		Get
			' 处理业务逻辑
			MyFeeType = lMyFeeType
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lMyFeeType <> Value Then
				' 写入业务逻辑
				lMyFeeType = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 收费对象编号
	Public Property FeeObjectNo() As String
		Get
			' 处理业务逻辑
			FeeObjectNo = strFeeObjectNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strFeeObjectNo <> Value Then
				' 写入业务逻辑
				strFeeObjectNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 费用项目编号
	Public Property FeeTypeNo() As String
		Get
			' 处理业务逻辑
			FeeTypeNo = strFeeTypeNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strFeeTypeNo <> Value Then
				' 写入业务逻辑
				strFeeTypeNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 数量
	Public Property Unit() As Decimal
		Get
			' 处理业务逻辑
			Unit = cUnit
		End Get
		Set(ByVal Value As Decimal)
			' 更改状态属性 
			If cUnit <> Value Then
				' 写入业务逻辑
				cUnit = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 单价
	Public Property UnitPrice() As Decimal
		Get
			' 处理业务逻辑
			UnitPrice = cUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			' 更改状态属性 
			If cUnitPrice <> Value Then
				' 写入业务逻辑
				cUnitPrice = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 金额
	Public Property FeeAmount() As Decimal
		Get
			' 处理业务逻辑
			FeeAmount = cFeeAmount
		End Get
		Set(ByVal Value As Decimal)
			' 更改状态属性 
			If cFeeAmount <> Value Then
				' 写入业务逻辑
				cFeeAmount = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 借贷类型
	Public Property CreditDebitType() As Integer
		Get
			' 处理业务逻辑
			CreditDebitType = lCreditDebitType
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lCreditDebitType <> Value Then
				' 写入业务逻辑
				lCreditDebitType = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 币种类型
	Public Property CurrencyType() As Integer
		Get
			' 处理业务逻辑
			CurrencyType = lCurrencyType
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lCurrencyType <> Value Then
				' 写入业务逻辑
				lCurrencyType = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 账户类型
	Public Property AccountType() As Integer
		Get
			' 处理业务逻辑
			AccountType = lAccountType
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lAccountType <> Value Then
				' 写入业务逻辑
				lAccountType = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 收据(发票)编号
	Public Property InvoCode() As String
		Get
			' 处理业务逻辑
			InvoCode = strInvoCode
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strInvoCode <> Value Then
				' 写入业务逻辑
				strInvoCode = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 状态
	Public Property FeeStatus() As Integer
		Get
			' 处理业务逻辑
			FeeStatus = lFeeStatus
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lFeeStatus <> Value Then
				' 写入业务逻辑
				lFeeStatus = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 收费备注
	Public Property FeeNote() As String
		Get
			' 处理业务逻辑
			FeeNote = strFeeNote
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strFeeNote <> Value Then
				' 写入业务逻辑
				strFeeNote = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 支付方式
	Public Property FeePayType() As Integer
		Get
			' 处理业务逻辑
			FeePayType = lFeePayType
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lFeePayType <> Value Then
				' 写入业务逻辑
				lFeePayType = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' As with every data setter here, assigning an equal value leaves the status alone, and a
	''' different value marks an Original record as Update. Nothing in the class stamps this date
	''' itself.
	''' </summary>
	Public Property MakingDate() As Date
		Get
			' 处理业务逻辑
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			' 更改状态属性 
			If dtMakingDate <> Value Then
				' 写入业务逻辑
				dtMakingDate = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			' 处理业务逻辑
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strMakingPersonNo <> Value Then
				' 写入业务逻辑
				strMakingPersonNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' LatestDate and LatestPersonNo are saved exactly as set. SaveToDB does not refresh them.
	''' </summary>
	Public Property LatestDate() As Date
		Get
			' 处理业务逻辑
			LatestDate = dtLatestDate
		End Get
		Set(ByVal Value As Date)
			' 更改状态属性 
			If dtLatestDate <> Value Then
				' 写入业务逻辑
				dtLatestDate = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestPersonNo() As String
		Get
			' 处理业务逻辑
			LatestPersonNo = strLatestPersonNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strLatestPersonNo <> Value Then
				' 写入业务逻辑
				strLatestPersonNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 所属班级编号
	Public Property ClassNo() As String
		Get
			' 处理业务逻辑
			ClassNo = strClassNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strClassNo <> Value Then
				' 写入业务逻辑
				strClassNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 所属部门编号
	Public Property DepartmentNo() As String
		Get
			' 处理业务逻辑
			DepartmentNo = strDepartmentNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strDepartmentNo <> Value Then
				' 写入业务逻辑
				strDepartmentNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' Out1ID to Out5ID start at -1 after ClearData, and they are saved as they are.
	''' </summary>
	Public Property Out1ID() As Integer
		Get
			' 处理业务逻辑
			Out1ID = lOut1ID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOut1ID <> Value Then
				' 写入业务逻辑
				lOut1ID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out2ID() As Integer
		Get
			' 处理业务逻辑
			Out2ID = lOut2ID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOut2ID <> Value Then
				' 写入业务逻辑
				lOut2ID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out3ID() As Integer
		Get
			' 处理业务逻辑
			Out3ID = lOut3ID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOut3ID <> Value Then
				' 写入业务逻辑
				lOut3ID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out4ID() As Integer
		Get
			' 处理业务逻辑
			Out4ID = lOut4ID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOut4ID <> Value Then
				' 写入业务逻辑
				lOut4ID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Out5ID() As Integer
		Get
			' 处理业务逻辑
			Out5ID = lOut5ID
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOut5ID <> Value Then
				' 写入业务逻辑
				lOut5ID = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 完成标识
	Public Property OvrFlag() As Integer
		Get
			' 处理业务逻辑
			OvrFlag = lOvrFlag
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			If lOvrFlag <> Value Then
				' 写入业务逻辑
				lOvrFlag = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 完成操作时间
	Public Property OvrDate() As Date
		Get
			' 处理业务逻辑
			OvrDate = dtOvrDate
		End Get
		Set(ByVal Value As Date)
			' 更改状态属性 
			If dtOvrDate <> Value Then
				' 写入业务逻辑
				dtOvrDate = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	' 完成操作人
	Public Property OvrPersonNo() As String
		Get
			' 处理业务逻辑
			OvrPersonNo = strOvrPersonNo
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			If strOvrPersonNo <> Value Then
				' 写入业务逻辑
				strOvrPersonNo = Value
				' 改变对象为更新状态
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' This is the default property, so obj(1) reads ChkFlag(1). Indexes start at 1, and an index
	''' outside 1..lArrayCount makes the getter return 0.
	''' </summary>
	Default Public Property ChkFlag(ByVal lIdx As Integer) As Integer
		Get
			' 处理业务逻辑
			If lIdx > 0 And lIdx <= lArrayCount Then
				' The getter never calls CheckArray, so before a load or a slot write every index
				' is out of range and the result is 0.
				ChkFlag = ArrayItem(lIdx - 1).lChkFlag
			End If
		End Get
		Set(ByVal Value As Integer)
			' 更改状态属性 
			Call CheckArray()
			' The setter allocates the slots first, so a flag can be set on a New object before
			' any load. It still needs G_objService to be set, because otherwise lArrayCount stays
			' 0 and the write is ignored.
			If lIdx > 0 And lIdx <= lArrayCount Then
				' Only a real change marks the record as Update. Writing the same value leaves an
				' Original record unchanged.
				If ArrayItem(lIdx - 1).lChkFlag <> Value Then
					' 写入业务逻辑
					ArrayItem(lIdx - 1).lChkFlag = Value
					' 改变对象为更新状态
					Call ChangeObjStatus()
				End If
			End If
		End Set
	End Property

	Public Property ChkPersonNo(ByVal lIdx As Integer) As String
		Get
			' 处理业务逻辑
			If lIdx > 0 And lIdx <= lArrayCount Then
				' An out-of-range index returns Nothing, not "".
				ChkPersonNo = ArrayItem(lIdx - 1).strChkPersonNo
			End If
		End Get
		Set(ByVal Value As String)
			' 更改状态属性 
			Call CheckArray()
			If lIdx > 0 And lIdx <= lArrayCount Then
				If ArrayItem(lIdx - 1).strChkPersonNo <> Value Then
					' 写入业务逻辑
					ArrayItem(lIdx - 1).strChkPersonNo = Value
					' 改变对象为更新状态
					Call ChangeObjStatus()
				End If
			End If
		End Set
	End Property

	Public Property ChkDate(ByVal lIdx As Integer) As Date
		Get
			' 处理业务逻辑
			If lIdx > 0 And lIdx <= lArrayCount Then
				' An out-of-range index returns the default Date value, not the 1900-01-01
				' placeholder that CheckArray and ClearData use.
				ChkDate = ArrayItem(lIdx - 1).dtChkDate
			End If
		End Get
		Set(ByVal Value As Date)
			' 更改状态属性 
			Call CheckArray()
			If lIdx > 0 And lIdx <= lArrayCount Then
				If ArrayItem(lIdx - 1).dtChkDate <> Value Then
					' 写入业务逻辑
					ArrayItem(lIdx - 1).dtChkDate = Value
					' 改变对象为更新状态
					Call ChangeObjStatus()
				End If
			End If
		End Set
	End Property

	''' <summary>
	''' Returns True only when the row exists and G_objService is connected. On success the ID is
	''' taken from the key and the status becomes Original.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
		On Error GoTo L1
		' For example, a freshly constructed object has MyFeeID -1, so LoadFromDB() with no key
		' returns False here and leaves the fields and strErrorMsg untouched.
		If lKey < 0 Then lKey = lMyFeeID '标识符(缺省值-1)
		If lKey < 0 Then Exit Function '没有输入标识符, 返回错误
		LoadFromDB = False '设置默认返回值
		' If G_objService is Nothing, this line raises an error, and On Error sends control to L1.
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				' The key is a Long stored into an Integer field. Under Option Strict Off a value
				' beyond the Integer range raises an overflow, which goes to L1.
				lMyFeeID = lKey
				LoadFromDB = True
			Else '没有找到对象
				' A missing row is treated like an error, so the current fields are wiped by
				' ClearData at L1.
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Marked Original so that later property changes move the record to Update and not New.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original '设置为原发状态
		Exit Function
L1:
		' A failed load resets the scalar fields, the ID and the status to New, but it leaves the
		' check slots as they were.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString() '增加错误描述
		'出现错误, 设置函数的返回结果
		LoadFromDB = False
	End Function

	''' <summary>
	''' Produces an unsaved copy. The fields of row lKey remain, the ID becomes -1 and the status
	''' becomes New. It returns False when the key resolves below 0 or the load fails.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
		If lKey < 0 Then lKey = lMyFeeID
		If lKey < 0 Then
			Exit Function
		Else
			' A record that is already loaded and unchanged is not read again. Its ID is dropped and
			' it is switched to New, so the next SaveToDB inserts it as a new row.
			If lKey = lMyFeeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original Then
				' The in-memory record is reused without a database read, so any change made since
				' its last load would not be present. That change would also have moved it out of
				' Original.
				lMyFeeID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
				CopyFromDB = True
			Else
				' When the load fails, LoadFromDB has already cleared the fields.
				If LoadFromDB(lKey) Then
					lMyFeeID = -1
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
					CopyFromDB = True
				Else
					CopyFromDB = False
				End If
			End If
		End If
	End Function

	''' <summary>
	''' Returns True for an Original record without running any SQL, but it still requires a
	''' connection first. On a failed insert or update the status stays as it was, so the call can
	''' be retried.
	''' </summary>
	Public Function SaveToDB() As Boolean
		'将当前数据保存到数据库中
		On Error GoTo L1
		Dim strSQL As String
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
					' 新建数据
					'产生插入数据库的SQL语句
					strSQL = GetInsertSQL()
					'执行插入操作, 获得对象标识
					lMyFeeID = G_objService.DB_GetInsertID(strSQL, False)
					If lMyFeeID > 0 Then
						' 成功新增一个对象
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original
						'设置函数的返回结果
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				' The update is keyed on lMyFeeID, so the record must hold the ID of an existing
				' row.
				Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_Update
					'产生更新数据库的SQL语句
					strSQL = GetUpdateSQL()
					'执行更新操作
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original
						'设置函数的返回结果
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original
					SaveToDB = True
				' Covers STATUS_Delete and any other value set through ObjStatus. Nothing is
				' written, and the method returns False.
				Case Else
					'  增加错误信息
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			' 数据库没有连接的错误
			'  增加错误信息
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Exit Function
L1:
		'  增加错误信息
		strErrorMsg = strErrorMsg & ErrorToString()
		' 发生错误, 则返回错误代码
		SaveToDB = False
	End Function

	''' <summary>
	''' A key of -1 means the current ID. When its own row is deleted, this object is then cleared to
	''' a blank New record.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
		' Any error, including a missing G_objService, ends at L1 and returns False.
		On Error GoTo L1 '捕获出现的错误
		If lKey < 0 Then lKey = lMyFeeID
		' A New object with ID -1 and no key argument can delete nothing. It reports the message
		' and does not use the L1 path.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		If G_objService.DB_IsConnect Then
			Dim strSQL As String
			'产生更新数据库的SQL语句
			strSQL = "Delete From MyFee Where MyFeeID= " & lKey
			'执行更新操作
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' This object changes only when lKey is its own ID. Deleting a row by another key
				' leaves its fields and status alone.
				If lKey = lMyFeeID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
				Delete = True
			Else
				strErrorMsg = "删除数据错误!" '增加错误信息
				GoTo L1
			End If
			'设置函数的返回结果
			Delete = True
		Else
			'数据库没有连接的错误
			strErrorMsg = "没有数据库联结!" '增加错误信息
			GoTo L1
		End If
		'删除成功, 清除相关数据
		If lKey = lMyFeeID Then Call ClearData()
		Exit Function
L1:
		'增加错误信息
		strErrorMsg = strErrorMsg & ErrorToString()
		'发生错误, 则返回错误
		Delete = False
	End Function

	''' <summary>
	''' Reads row lKey directly into the private fields, bypassing the setters, so no status changes
	''' here. It returns False when the row is missing or any read fails. The caller LoadFromDB sets
	''' the ID and the status.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
		'根据传入的唯一标识符打开一个属性集
		'打开一个属性集
		'初始化返回值
		On Error GoTo L0
		Dim rsData As ADODB.Recordset
		Dim bFound As Boolean
		Dim lIdx As Integer
		' The query is Select *, so the row must also supply the Chk columns read further down.
		rsData = G_objService.DB_ExecSelectSQL("Select * From MyFee Where MyFeeID = " & lKey, False)
		' A missing row returns the default False after closing the recordset. strErrorMsg is left
		' unchanged.
		If rsData.EOF Then
			bFound = False
			rsData.Close()
			Exit Function
		End If

		bFound = True
		' 读入属性集合数据
		lAccountID = G_objService.SB_MyVal(rsData.Fields("AccountID").Value)
		lVoucherID = G_objService.SB_MyVal(rsData.Fields("VoucherID").Value)
		lMyFeeType = G_objService.SB_MyVal(rsData.Fields("MyFeeType").Value)
		strFeeObjectNo = G_objService.SB_MyTrim(rsData.Fields("FeeObjectNo").Value)
		strFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("FeeTypeNo").Value)
		cUnit = G_objService.SB_MyVal(rsData.Fields("Unit").Value)
		cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)
		cFeeAmount = G_objService.SB_MyVal(rsData.Fields("FeeAmount").Value)
		lCreditDebitType = G_objService.SB_MyVal(rsData.Fields("CreditDebitType").Value)
		lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
		lAccountType = G_objService.SB_MyVal(rsData.Fields("AccountType").Value)
		strInvoCode = G_objService.SB_MyTrim(rsData.Fields("InvoCode").Value)
		lFeeStatus = G_objService.SB_MyVal(rsData.Fields("FeeStatus").Value)
		strFeeNote = G_objService.SB_MyTrim(rsData.Fields("FeeNote").Value)
		lFeePayType = G_objService.SB_MyVal(rsData.Fields("FeePayType").Value)
		dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
		strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
		strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
		lOut1ID = G_objService.SB_MyVal(rsData.Fields("Out1ID").Value)
		lOut2ID = G_objService.SB_MyVal(rsData.Fields("Out2ID").Value)
		lOut3ID = G_objService.SB_MyVal(rsData.Fields("Out3ID").Value)
		lOut4ID = G_objService.SB_MyVal(rsData.Fields("Out4ID").Value)
		lOut5ID = G_objService.SB_MyVal(rsData.Fields("Out5ID").Value)
		lOvrFlag = G_objService.SB_MyVal(rsData.Fields("OvrFlag").Value)
		dtOvrDate = G_objService.DB_MyDate(rsData.Fields("OvrDate").Value)
		strOvrPersonNo = G_objService.SB_MyTrim(rsData.Fields("OvrPersonNo").Value)

		' Makes sure the slots exist before the loop. G_objService is already in use at this
		' point, so lArrayCount becomes 2.
		Call CheckArray()
		For lIdx = 1 To lArrayCount
			' Column names are built from the slot number. For lIdx = 2 they are Chk2Flag,
			' Chk2PersonNo and Chk2Date.
			ArrayItem(lIdx - 1).lChkFlag = G_objService.SB_MyVal(rsData.Fields("Chk" & lIdx & "Flag").Value)
			ArrayItem(lIdx - 1).strChkPersonNo = G_objService.SB_MyTrim(rsData.Fields("Chk" & lIdx & "PersonNo").Value)
			ArrayItem(lIdx - 1).dtChkDate = G_objService.DB_MyDate(rsData.Fields("Chk" & lIdx & "Date").Value)
		Next lIdx

		rsData.Close()
		LoadDataFromDB = bFound '设置函数的返回结果
		Exit Function
L0:
		'出现错误, 则处理
		strErrorMsg = strErrorMsg & ErrorToString() '增加错误描述
		' Resume Next makes sure a failure in Close cannot leave this handler. The recordset may
		' be open or unassigned at this point.
		On Error Resume Next
		If Not (rsData Is Nothing) Then rsData.Close()
		'发生错误, 则返回错误
		LoadDataFromDB = False
	End Function

	''' <summary>
	''' The Chk columns of the allocated slots are written here, in the same way as in
	''' GetInsertSQL.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		Dim lCnt As Integer
		' 产生更新数据的SQL语句
		strSQL = "Update MyFee Set "
		' Numeric fields are concatenated without quotes. Text goes through SB_FormatSQLString
		' inside single quotes.
		strSQL = strSQL & "AccountID=" & lAccountID & ","
		strSQL = strSQL & "VoucherID=" & lVoucherID & ","
		strSQL = strSQL & "MyFeeType=" & lMyFeeType & ","
		strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strSQL = strSQL & "Unit=" & cUnit & ","
		strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
		strSQL = strSQL & "FeeAmount=" & cFeeAmount & ","
		strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
		strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
		strSQL = strSQL & "AccountType=" & lAccountType & ","
		strSQL = strSQL & "InvoCode='" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
		strSQL = strSQL & "FeeStatus=" & lFeeStatus & ","
		strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strSQL = strSQL & "FeePayType=" & lFeePayType & ","
		' Dates use the yyyy-MM-dd HH:mm:ss pattern. The ClearData placeholder is written as
		' '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & "Out1ID=" & lOut1ID & ","
		strSQL = strSQL & "Out2ID=" & lOut2ID & ","
		strSQL = strSQL & "Out3ID=" & lOut3ID & ","
		strSQL = strSQL & "Out4ID=" & lOut4ID & ","
		strSQL = strSQL & "Out5ID=" & lOut5ID & ","
		strSQL = strSQL & "OvrFlag=" & lOvrFlag & ","
		strSQL = strSQL & "OvrDate='" & Format(dtOvrDate, "yyyy-MM-dd HH:mm:ss") & "',"
		' The last fixed column has no trailing comma, because each check slot piece below begins
		' with its own comma.
		strSQL = strSQL & "OvrPersonNo='" & G_objService.SB_FormatSQLString(strOvrPersonNo) & "'"
		' Unlike GetInsertSQL, this method does not call CheckArray. With two slots it appends
		' ,Chk1Flag=0,Chk1PersonNo='',Chk1Date='1900-01-01 00:00:00' and then the same for Chk2.
		For lCnt = 1 To lArrayCount
			strSQL = strSQL & ",Chk" & lCnt & "Flag=" & ArrayItem(lCnt - 1).lChkFlag _
					& ",Chk" & lCnt & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(lCnt - 1).strChkPersonNo) & "'" _
					& ",Chk" & lCnt & "Date='" & Format(ArrayItem(lCnt - 1).dtChkDate, "yyyy-MM-dd HH:mm:ss") & "'"
		Next lCnt

		' The WHERE clause uses the in-memory ID, so the update changes at most the row with that
		' ID.
		strSQL = strSQL & " Where MyFeeID=" & lMyFeeID
		GetUpdateSQL = strSQL
	End Function

	Private Function GetInsertSQL() As String
		' All three variables are String. strList and strValue start as Nothing, which
		' concatenates as an empty string.
		Dim strSQL, strList, strValue As String
		Dim lCnt As Integer

		' Allocating here means an insert made after SetService always carries both check slots,
		' even if none was set.
		CheckArray()
		' The column names and the values are built in the same loop, so their order matches. With
		' two slots strList is ,Chk1Flag,Chk1PersonNo,Chk1Date,Chk2Flag,Chk2PersonNo,Chk2Date.
		For lCnt = 1 To lArrayCount
			strList = strList & ",Chk" & lCnt & "Flag" _
					& ",Chk" & lCnt & "PersonNo" _
					& ",Chk" & lCnt & "Date"
			strValue = strValue & "," & ArrayItem(lCnt - 1).lChkFlag _
					& ",'" & G_objService.SB_FormatSQLString(ArrayItem(lCnt - 1).strChkPersonNo) & "'" _
					& ",'" & Format(ArrayItem(lCnt - 1).dtChkDate, "yyyy-MM-dd HH:mm:ss") & "'"
		Next lCnt

		' 产生插入新对象的SQL语句
		strSQL = "Insert Into MyFee ("
		strSQL = strSQL & "AccountID,"
		strSQL = strSQL & "VoucherID,"
		strSQL = strSQL & "MyFeeType,"
		strSQL = strSQL & "FeeObjectNo,"
		strSQL = strSQL & "FeeTypeNo,"
		strSQL = strSQL & "Unit,"
		strSQL = strSQL & "UnitPrice,"
		strSQL = strSQL & "FeeAmount,"
		strSQL = strSQL & "CreditDebitType,"
		strSQL = strSQL & "CurrencyType,"
		strSQL = strSQL & "AccountType,"
		strSQL = strSQL & "InvoCode,"
		strSQL = strSQL & "FeeStatus,"
		strSQL = strSQL & "FeeNote,"
		strSQL = strSQL & "FeePayType,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "LatestDate,"
		strSQL = strSQL & "LatestPersonNo,"
		strSQL = strSQL & "ClassNo,"
		strSQL = strSQL & "DepartmentNo,"
		strSQL = strSQL & "Out1ID,"
		strSQL = strSQL & "Out2ID,"
		strSQL = strSQL & "Out3ID,"
		strSQL = strSQL & "Out4ID,"
		strSQL = strSQL & "Out5ID,"
		strSQL = strSQL & "OvrFlag,"
		strSQL = strSQL & "OvrDate,"
		strSQL = strSQL & "OvrPersonNo" & strList
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lAccountID & ","
		strSQL = strSQL & lVoucherID & ","
		strSQL = strSQL & lMyFeeType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
		strSQL = strSQL & cUnit & ","
		strSQL = strSQL & cUnitPrice & ","
		strSQL = strSQL & cFeeAmount & ","
		strSQL = strSQL & lCreditDebitType & ","
		strSQL = strSQL & lCurrencyType & ","
		strSQL = strSQL & lAccountType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoCode) & "',"
		strSQL = strSQL & lFeeStatus & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
		strSQL = strSQL & lFeePayType & ","
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
		strSQL = strSQL & lOut1ID & ","
		strSQL = strSQL & lOut2ID & ","
		strSQL = strSQL & lOut3ID & ","
		strSQL = strSQL & lOut4ID & ","
		strSQL = strSQL & lOut5ID & ","
		strSQL = strSQL & lOvrFlag & ","
		strSQL = strSQL & "'" & Format(dtOvrDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOvrPersonNo) & "'" & strValue
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets every scalar field to a placeholder. IDs become -1, numbers 0, text "" and dates
	''' 1900-01-01, and the status becomes New. The check slots are not reset.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
		lMyFeeID = -1
		lAccountID = -1
		lVoucherID = -1
		lMyFeeType = 0
		strFeeObjectNo = ""
		strFeeTypeNo = ""
		cUnit = 0
		cUnitPrice = 0
		cFeeAmount = 0
		lCreditDebitType = 0
		lCurrencyType = 0
		lAccountType = 0
		strInvoCode = ""
		lFeeStatus = 0
		strFeeNote = ""
		lFeePayType = 0
		' Under Option Strict Off the string is converted to a Date at run time.
		dtMakingDate = "1900-01-01"
		strMakingPersonNo = ""
		dtLatestDate = "1900-01-01"
		strLatestPersonNo = ""
		strClassNo = ""
		strDepartmentNo = ""
		lOut1ID = -1
		lOut2ID = -1
		lOut3ID = -1
		lOut4ID = -1
		lOut5ID = -1
		lOvrFlag = 0
		dtOvrDate = "1900-01-01"
		strOvrPersonNo = ""
	End Sub

	''' <summary>
	''' The constructor's only setup step, and it is identical to ClearData.
	''' </summary>
	Private Sub SetDefaultNew()
		'设置定制表单类对象的默认初始值
		Call ClearData()
	End Sub

	''' <summary>
	''' Only Original changes, and it becomes Update. New stays New so the record is still inserted,
	''' and Update and Delete are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		'设置定制表单类对象的状态变量
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_New
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_Update
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_Original
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_Update
			Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_Delete
		End Select
	End Sub

	''' <summary>
	''' Stamps or clears check slot lIndex directly in the SvcOrderOperate row with OrderOperateID
	''' lKey. It does not touch this object or the MyFee table, and it returns the result of
	''' DB_ExecUpdateSQL.
	''' </summary>
	Public Function OverOperate(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal bOver As Boolean = True, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
		'系统处理过程
		Dim lFlag As Integer
		Dim strSQL, strPersonNo, strDate, strWhere As String
		' Keys below 1 return the default False, and no SQL is run.
		If lKey < 1 Then Exit Function
		'进行记录处理
		If bOver Then
			lFlag = 1
			If strOpPersonNo = "" Then
				' When no person is given, the value comes from G_objService parameter 101.
				strPersonNo = G_objService.LG_GetParaStr(101)
			Else
				strPersonNo = strOpPersonNo
			End If
			If strOpDate = "" Then
				strDate = G_objService.SB_GetTimeNow()
			Else
				strDate = strOpDate
			End If
			' The guard stamps the slot only while its flag is still 0, so an existing stamp is
			' not overwritten. Clearing (bOver False) has no guard.
			strWhere = " And Chk" & lIndex & "Flag=0"
		Else
			lFlag = 0
			strPersonNo = ""
			strDate = "1900-01-01"
		End If
		strSQL = "Update SvcOrderOperate Set "
		If strNote <> "" Then
			' The note is appended to the existing OperateNote after a single space and is never
			' replaced.
			strSQL = strSQL & "OperateNote=OperateNote+' " & G_objService.SB_FormatSQLString(strNote) & "',"
		End If
		strSQL = strSQL & "Chk" & lIndex & "Flag=" & lFlag & ","
		strSQL = strSQL & "Chk" & lIndex & "PersonNo='" & G_objService.SB_FormatSQLString(strPersonNo) & "',"
		' The date is written as the text supplied or returned by SB_GetTimeNow, passed through
		' SB_FormatSQLString and not Format.
		strSQL = strSQL & "Chk" & lIndex & "Date='" & G_objService.SB_FormatSQLString(strDate) & "'"
		' For example, lKey 5 and lIndex 2 with bOver True end in "Where OrderOperateID=5 And
		' Chk2Flag=0".
		strSQL = strSQL & " Where OrderOperateID=" & lKey & strWhere
		OverOperate = G_objService.DB_ExecUpdateSQL(strSQL, False)

	End Function

	''' <summary>
	''' Allocates the two check slots only once, and only when G_objService is set. Until this runs,
	''' lArrayCount stays 0, so ChkFlag, ChkPersonNo and ChkDate return defaults. LoadDataFromDB,
	''' GetInsertSQL and the ChkFlag, ChkPersonNo and ChkDate setters call it.
	''' </summary>
	Private Sub CheckArray()
		Dim lCnt As Integer
		' Runs at most once per object, because lArrayCount stays 2 afterwards. With G_objService
		' Nothing the slots remain unallocated.
		If (lArrayCount <= 0) And Not (G_objService Is Nothing) Then
			lArrayCount = 2
			' ReDim with 2 gives indices 0 through 2. Only 0 and 1 are used, by the loops bounded
			' by lArrayCount.
			ReDim ArrayItem(lArrayCount)
			For lCnt = 1 To lArrayCount
				ArrayItem(lCnt - 1).lChkFlag = 0
				ArrayItem(lCnt - 1).strChkPersonNo = ""
				' Uses the same 1900-01-01 placeholder as ClearData.
				ArrayItem(lCnt - 1).dtChkDate = "1900-01-01"
			Next lCnt
		End If
	End Sub
End Class
