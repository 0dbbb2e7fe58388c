' Keeps one PriceDisCon row in memory and moves it to and from the database through G_objService,
' which SetService must set before any load, save or delete. Every setter except the key's calls
' ChangeObjStatus, so a loaded record (OBJ_INIT) becomes OBJ_UPDATE, and SaveToDB chooses insert,
' update or nothing from that state. After an insert, MakingTsFeeGroupCode calls AfterInsert to
' create a linked TsInputFee, derives the group number from the new ID, and writes both back to
' the row. Delete removes the row together with the TsInputFee rows that carry its group number.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.String

Imports ADODB
Imports CalvoBex.SysConst

Public Class PriceDisCon
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Lifecycle state read by SaveToDB: OBJ_NEW after ClearData or a copy, OBJ_INIT after a load
	''' or a save, OBJ_UPDATE after a field change on a loaded record.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Failure paths set or append to this text and ErrorMessage returns it; ClearData does not
	''' reset it.
	''' </summary>
	Private strErrorMsg As String

	'private node
	Private lPriDisConID As Integer
	Private lPriDischargeID As Integer
	''' <summary>
	''' Set after an insert to the InputFeeID of the TsInputFee row that AfterInsert saves.
	''' </summary>
	Private lDisFrtFeeID As Integer
	Private strDisConTypeNo As String
	''' <summary>
	''' Filled after an insert from GetFeeGroupNo with FromTypeConst.PriceDisCon and the new key;
	''' Delete uses it to find the TsInputFee rows to remove.
	''' </summary>
	Private strDisConFeeGrpNo As String
	Private strPriDisConNote As String

	Private Sub Class_Initialize_Renamed()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' The object starts with the ClearData defaults, key -1 and state OBJ_NEW, so a first SaveToDB
	''' inserts.
	''' </summary>
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub


	' 设置数据库联接
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		' A server that is not connected is refused, G_objService keeps its earlier value and
		' False is returned.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	'状态属性ObjStatus READ/WRITE
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus          'objStatus:对象状态
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Writes the state directly without ChangeObjStatus, so a caller can force which
			' branch SaveToDB takes.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	'出错信息属性 READ
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property

	'主键属性PriDisConID READ/Write
	Public Property PriDisConID() As Integer
		Get
			PriDisConID = lPriDisConID
		End Get
		Set(ByVal Value As Integer)
			' Does not touch the state, so setting a key on a new object does not turn the next
			' save into an update; LoadFromDB and Delete use this value when called without a key.
			lPriDisConID = Value
		End Set
	End Property

	'价格属性PriceID属性PriDischargeID READ/WRITE
	Public Property PriDischargeID() As Integer
		Get
			PriDischargeID = lPriDischargeID
		End Get
		Set(ByVal Value As Integer)
			If lPriDischargeID <> Value Then
				lPriDischargeID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'关联到海洋费用属性DisFrtFeeID READ/WRITE
	Public Property DisFrtFeeID() As Integer
		Get
			DisFrtFeeID = lDisFrtFeeID
		End Get
		Set(ByVal Value As Integer)
			If lDisFrtFeeID <> Value Then
				lDisFrtFeeID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'集装箱规格属性DisConTypeNo READ/WRITE
	Public Property DisConTypeNo() As String
		Get
			DisConTypeNo = strDisConTypeNo
		End Get
		Set(ByVal Value As String)
			If strDisConTypeNo <> Value Then
				strDisConTypeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地输入费用组标识属性DisConFeeGrpNo READ/WRITE
	Public Property DisConFeeGrpNo() As String
		Get
			DisConFeeGrpNo = strDisConFeeGrpNo
		End Get
		Set(ByVal Value As String)
			If strDisConFeeGrpNo <> Value Then
				strDisConFeeGrpNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地信息PriDisConNote属性PriDisConNote READ/WRITE
	Public Property PriDisConNote() As String
		Get
			PriDisConNote = strPriDisConNote
		End Get
		Set(ByVal Value As String)
			If strPriDisConNote <> Value Then
				strPriDisConNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'根据ID号码从数据库中装载数据,或者使用主键属性PriDisConID为条件装载
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'lKey:主键号码

		On Error GoTo ErrHandle
		' The default -1 means "use the current key"; if that is still negative, as after
		' ClearData, the function returns False without changing fields or the error text.
		If lKey < 0 Then lKey = lPriDisConID
		If lKey < 0 Then Exit Function

		' 读入数据
		Dim bIsExist As Boolean
		bIsExist = False
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				lPriDisConID = lKey
				bIsExist = True
			Else
				' A missing row ends in ErrHandle, which calls ClearData, so a failed load leaves
				' a blank OBJ_NEW object.
				GoTo ErrHandle
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrHandle
		End If
		' LoadDataFromDB writes the backing fields directly instead of going through the setters,
		' so the state only changes here, after the read has succeeded.
		lObjStatus = SysObjStatusConstants.OBJ_INIT
		LoadFromDB = bIsExist
		Exit Function
ErrHandle:
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	'复制数据,复制数据的时候主键为空
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'lKey:主键号码
		Dim bIsExist As Boolean
		If lKey < 0 Then lKey = lPriDisConID
		If lKey < 0 Then Exit Function

		' This is a shortcut for when this key is already loaded and unchanged. The ID becomes -1
		' and the state OBJ_NEW, as after a reload, until the next insert sets it.
		If lKey = lPriDisConID And lObjStatus = SysObjStatusConstants.OBJ_INIT Then
			lPriDisConID = -1
			lObjStatus = SysObjStatusConstants.OBJ_NEW
			CopyFromDB = True
			Exit Function
		End If
		' 读入数据
		bIsExist = LoadFromDB(lKey)
		If bIsExist Then
			lPriDisConID = -1 'as copy object
			lObjStatus = SysObjStatusConstants.OBJ_NEW
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function

	'保存数据到数据库中
	Public Function SaveToDB() As Boolean
		'lObjStatus:对象状态

		On Error GoTo ErrHandle


		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case SysObjStatusConstants.OBJ_NEW
					' Insert
					Dim sSQL As String
					sSQL = GetInsertSQL()
					' DB_GetInsertID runs the insert and returns the new key; zero or a negative
					' value is treated as a failed insert.
					lPriDisConID = G_objService.DB_GetInsertID(sSQL)
					If lPriDisConID > 0 Then
						lObjStatus = SysObjStatusConstants.OBJ_INIT
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrHandle
					End If

					' Reached only after a successful insert; SaveToDB has already been set to
					' True, and the outcome of the follow-up update does not change it.
					MakingTsFeeGroupCode()

				Case SysObjStatusConstants.OBJ_UPDATE
					'Update
					Dim sSQL As String
					sSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(sSQL) Then
						lObjStatus = SysObjStatusConstants.OBJ_INIT
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ErrHandle
					End If
				' Nothing has changed since the last load or save, so nothing is written.
				Case SysObjStatusConstants.OBJ_INIT
					SaveToDB = True

				' Any other state, such as OBJ_DEL, fails without touching the database.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ErrHandle
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrHandle
		End If
		Exit Function
ErrHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	'**********************************************
	'Purpose: 根据主键号码,或者属性PriDisConID为条件删除数据,同时删除InputFee
	'**********************************************
	'输入参数：
	'		lKey:主键号码
	' 返回值: True 成功 False 失败
	'**********************************************
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrHandle

		If lKey < 0 Then lKey = lPriDisConID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		' 删除数据
		Dim sSQL As String
		If G_objService.DB_IsConnect Then
			' The row is loaded first so that the stored group number, not an unsaved in-memory
			' value, decides which TsInputFee rows go; a failed load also clears the object.
			If LoadFromDB(lKey) Then
				sSQL = "Delete PriceDisCon Where PriDisConID= " & lKey & vbCrLf
				' Both deletes go in one batch separated by CRLF; the TsInputFee delete is added
				' only for a non-empty group number.
				If strDisConFeeGrpNo <> "" Then sSQL = sSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "'" & vbCrLf
			Else
				Delete = False
				strErrorMsg = "装载数据错误!"
				Exit Function
			End If
			If G_objService.DB_ExecUpdateSQL(sSQL) Then
				lObjStatus = SysObjStatusConstants.OBJ_NEW
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo ErrHandle
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrHandle
		End If
		'删除数据成功
		ClearData()
		Exit Function
ErrHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	'从数据库装载数据
	Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

		On Error GoTo ErrHandle

		LoadDataFromDB = False

		' 读入数据
		Dim rs As ADODB.Recordset
		' The key is an Integer, so it is concatenated into the query without quotes.
		rs = G_objService.DB_ExecSelectSQL("Select * From PriceDisCon Where PriDisConID = " & lKey)
		If rs.EOF Then
			LoadDataFromDB = False
			rs.Close()
			Exit Function
		Else
			LoadDataFromDB = True
			lPriDischargeID = G_objService.SB_MyVal(rs.Fields("PriDischargeID").Value)
			lDisFrtFeeID = G_objService.SB_MyVal(rs.Fields("DisFrtFeeID").Value)
			strDisConTypeNo = G_objService.SB_MyTrim(rs.Fields("DisConTypeNo").Value)
			strDisConFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("DisConFeeGrpNo").Value)
			strPriDisConNote = G_objService.SB_MyTrim(rs.Fields("PriDisConNote").Value)
			rs.Close()
		End If
		Exit Function

ErrHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed only if it was opened, because the error may occur before or
		' after DB_ExecSelectSQL returns.
		If Not rs Is Nothing AndAlso rs.State <> ObjectStateEnum.adStateClosed Then rs.Close()
		LoadDataFromDB = False

	End Function

	'**********************************************
	'Purpose: 获得对象的修改的SQL语句
	'**********************************************
	' <<GetUpdateSQL>>
	Private Function GetUpdateSQL() As String
		' 写更新纪录的语句
		Dim sTmpSQL As String
		sTmpSQL = "Update PriceDisCon Set "

		' String columns are quoted and passed through SB_FormatSQLString, numbers are written as
		' is; with PriDischargeID 5 and DisFrtFeeID 7 the text begins "Update PriceDisCon Set
		' PriDischargeID=5,DisFrtFeeID=7,".
		sTmpSQL = sTmpSQL & "PriDischargeID=" & lPriDischargeID & ","

		sTmpSQL = sTmpSQL & "DisFrtFeeID=" & lDisFrtFeeID & ","

		sTmpSQL = sTmpSQL & "DisConTypeNo='" & G_objService.SB_FormatSQLString(strDisConTypeNo) & "',"

		sTmpSQL = sTmpSQL & "DisConFeeGrpNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "',"

		sTmpSQL = sTmpSQL & "PriDisConNote='" & G_objService.SB_FormatSQLString(strPriDisConNote) & "'"

		sTmpSQL = sTmpSQL & " Where PriDisConID=" & lPriDisConID
		GetUpdateSQL = sTmpSQL

	End Function

	'**********************************************
	'Purpose: 组织Insert的sql语句
	'**********************************************
	' <<GetInsertSQL>>
	Private Function GetInsertSQL() As String
		Dim sTmpSQL As String
		' 写入主表数据
		sTmpSQL = "Insert Into PriceDisCon ("

		' The key column is left out because the database assigns it and DB_GetInsertID returns
		' it; the column list and the value list must stay in the same order.
		sTmpSQL = sTmpSQL & "PriDischargeID,"
		sTmpSQL = sTmpSQL & "DisFrtFeeID,"
		sTmpSQL = sTmpSQL & "DisConTypeNo,"
		sTmpSQL = sTmpSQL & "DisConFeeGrpNo,"
		sTmpSQL = sTmpSQL & "PriDisConNote"
		sTmpSQL = sTmpSQL & ") Values("

		sTmpSQL = sTmpSQL & lPriDischargeID & ","
		sTmpSQL = sTmpSQL & lDisFrtFeeID & ","
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDisConTypeNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strPriDisConNote) & "'"
		sTmpSQL = sTmpSQL & ")"

		GetInsertSQL = sTmpSQL

	End Function

	'**********************************************
	'Purpose: clear class data
	'**********************************************
	'输入参数：
	'		bCopy as boolean=False 是否为copy的新对象
	' 返回值: 无
	' <<ClearData>>
	'**********************************************
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		' 清除所有数据
		lObjStatus = SysObjStatusConstants.OBJ_NEW

		' Attributes Initial
		lPriDisConID = -1
		' Foreign IDs reset to -1, the same marker used for "no key".
		lPriDischargeID = -1
		lDisFrtFeeID = -1
		strDisConTypeNo = ""
		strDisConFeeGrpNo = ""
		strPriDisConNote = ""
	End Sub

	' 清除所有数据
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	'当改变状态属性的时候
	'		PriceID属性PriDischargeID
	'		关联到海洋费用属性DisFrtFeeID
	'		集装箱规格属性DisConTypeNo
	'		目的地输入费用组标识属性DisConFeeGrpNo
	'		目的地信息PriDisConNote属性PriDisConNote
	' <<ChangeObjStatus>>
	Private Sub ChangeObjStatus()
		' 检查数据状态
		Select Case lObjStatus
			' Only OBJ_INIT moves to OBJ_UPDATE; a new record stays OBJ_NEW so it is still
			' inserted, and the other states are left as they are.
			Case SysObjStatusConstants.OBJ_NEW
			Case SysObjStatusConstants.OBJ_UPDATE
			Case SysObjStatusConstants.OBJ_INIT
				lObjStatus = SysObjStatusConstants.OBJ_UPDATE
			Case SysObjStatusConstants.OBJ_DEL
		End Select
	End Sub

	' <<AfterInsert>>
	Private Sub AfterInsert()
		' Creates a local-currency debit fee with closing account type and object type PriceDis,
		' its fee type read from the system value AccitemNo_PriDisFrt; lDisFrtFeeID changes only
		' if that fee saves.
		Dim objInputFee As TsInputFee
		objInputFee = New TsInputFee
		objInputFee.SetService(G_objService)
		objInputFee.CurrencyType = CurrencyTypeConst.Local
		' 借贷记性质
		objInputFee.CreditDebitType = CreditDebitTypeConst.Debit
		' 默认合计
		objInputFee.AccountType = AccountTypeConst.Closing

		objInputFee.FeeObjectType = FromTypeConst.PriceDis
		objInputFee.FeeTypeNo = G_objService.DB_GetSystemValue(SysValueConst.AccitemNo_PriDisFrt)
		If objInputFee.SaveToDB() Then
			lDisFrtFeeID = objInputFee.InputFeeID
		End If
	End Sub

	' <<MakingTsFeeGroupCode>>
	Private Sub MakingTsFeeGroupCode()
		Dim strTmpSQL As String
		' The earlier fee ID is kept so the TsInputFee group update is added only when AfterInsert
		' stored a new fee.
		Dim lPrevFeeID As Integer = lDisFrtFeeID
		AfterInsert()

		' 产生标识
		strDisConFeeGrpNo = GetFeeGroupNo(FromTypeConst.PriceDisCon, lPriDisConID)
		' Example: new key 12 and AfterInsert saves fee 30 while the old value was -1; one batch
		' sets DisFrtFeeID=30 and the group number on row 12 and writes the same group number to
		' InputFeeID 30. If the fee save fails, the IDs match and only the first statement is
		' sent.
		strTmpSQL = "Update PriceDisCon Set DisFrtFeeID=" & lDisFrtFeeID & _
			",DisConFeeGrpNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "' Where PriDisConID = " & lPriDisConID & vbCrLf
		If lDisFrtFeeID <> lPrevFeeID Then strTmpSQL = strTmpSQL & "Update TsInputFee Set FeeGroupNo='" & G_objService.SB_FormatSQLString(strDisConFeeGrpNo) & "' Where InputFeeID=" & lDisFrtFeeID
		' The result is not checked and the state stays OBJ_INIT, even though the in-memory group
		' number and fee ID have already changed.
		G_objService.DB_ExecUpdateSQL(strTmpSQL)
	End Sub

End Class
