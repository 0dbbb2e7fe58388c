' Keeps one PriceDischarge row in memory and moves it to and from the database through
' G_objService, which SetService must set first. Every setter except the key's calls
' ChangeObjStatus, and SaveToDB inserts, updates or does nothing depending on the resulting state.
' After an insert, MakingTsFeeGroupCode derives DestFeeGrpNo from the new key and stores it in a
' second update; SaveToDB reports a failure if that step leaves the state changed.
' CopyConFromPriceMain uses the loaded key to insert one PriceDisCon child for each container type
' listed in PriceCon for a given price, and Delete removes the row along with the TsInputFee rows
' that share its group number.
Option Strict Off
Option Explicit On
Imports System.Data.SqlClient
Imports System.String

Imports ADODB
Imports CalvoBex.SysConst

Public Class PriceDischarge
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Lifecycle state read by SaveToDB: OBJ_NEW after ClearData or a copy, OBJ_INIT after a load
	''' or a save, OBJ_UPDATE after a field change on a loaded record or a failed group number
	''' update.
	''' </summary>
	Private lObjStatus As SysObjStatusConstants
	''' <summary>
	''' Failure paths set or append to this text, which ErrorMessage returns; ClearData does not
	''' reset it.
	''' </summary>
	Private strErrorMsg As String

	'private node
	Private lPriDischargeID As Integer
	Private strDisPortNo As String
	Private strDestPortNo As String
	''' <summary>
	''' Empty on a new object; filled after the insert from GetFeeGroupNo with
	''' FromTypeConst.PriceDis and the new key, and used by Delete to find TsInputFee rows.
	''' </summary>
	Private strDestFeeGrpNo As String
	Private strDestAgentNo As String
	Private strDestDaysNote As String
	Private strDestPortNote As String

	Private Sub Class_Initialize_Renamed()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' The object starts with the ClearData defaults, key -1 and state OBJ_NEW.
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

	'主键属性PriDischargeID READ/Write
	Public Property PriDischargeID() As Integer
		Get
			PriDischargeID = lPriDischargeID
		End Get
		Set(ByVal Value As Integer)
			' Does not change the state; LoadFromDB, Delete and CopyConFromPriceMain all read this
			' value.
			lPriDischargeID = Value
		End Set
	End Property

	'起运港PortNo属性DisPortNo READ/WRITE
	Public Property DisPortNo() As String
		Get
			DisPortNo = strDisPortNo
		End Get
		Set(ByVal Value As String)
			If strDisPortNo <> Value Then
				strDisPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的港portNo属性DestPortNo READ/WRITE
	Public Property DestPortNo() As String
		Get
			DestPortNo = strDestPortNo
		End Get
		Set(ByVal Value As String)
			If strDestPortNo <> Value Then
				strDestPortNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地目的地输入费用组标识DestFeeGrpNo属性DestFeeGrpNo READ/WRITE
	Public Property DestFeeGrpNo() As String
		Get
			DestFeeGrpNo = strDestFeeGrpNo
		End Get
		Set(ByVal Value As String)
			If strDestFeeGrpNo <> Value Then
				strDestFeeGrpNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地代理DestAgentNo属性DestAgentNo READ/WRITE
	Public Property DestAgentNo() As String
		Get
			DestAgentNo = strDestAgentNo
		End Get
		Set(ByVal Value As String)
			If strDestAgentNo <> Value Then
				strDestAgentNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地DestDaysNote属性DestDaysNote READ/WRITE
	Public Property DestDaysNote() As String
		Get
			DestDaysNote = strDestDaysNote
		End Get
		Set(ByVal Value As String)
			If strDestDaysNote <> Value Then
				strDestDaysNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'目的地DestPortNote属性DestPortNote READ/WRITE
	Public Property DestPortNote() As String
		Get
			DestPortNote = strDestPortNote
		End Get
		Set(ByVal Value As String)
			If strDestPortNote <> Value Then
				strDestPortNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	'根据ID号码从数据库中装载数据,或者使用主键属性PriDischargeID为条件装载
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		'lKey:主键号码

		On Error GoTo ErrHandle
		' The default -1 means "use the current key"; if that is still negative, the function
		' returns False without touching fields or the error text.
		If lKey < 0 Then lKey = lPriDischargeID
		If lKey < 0 Then Exit Function

		' 读入数据
		Dim bIsExist As Boolean
		bIsExist = False
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				lPriDischargeID = lKey
				bIsExist = True
			Else
				' A missing row ends in ErrHandle, whose ClearData leaves a blank OBJ_NEW object.
				GoTo ErrHandle
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrHandle
		End If
		' The fields were written directly by LoadDataFromDB without the setters, so the state is
		' set only once the read has succeeded.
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
		If lKey < 0 Then lKey = lPriDischargeID
		If lKey < 0 Then Exit Function

		' This is a shortcut for when this key is already loaded and unchanged. The fields are
		' reused, the ID becomes -1 and the state flips to OBJ_NEW, so the next save inserts a new
		' row. SaveToDB sets the inserted ID.
		If lKey = lPriDischargeID And lObjStatus = SysObjStatusConstants.OBJ_INIT Then
			lPriDischargeID = -1
			lObjStatus = SysObjStatusConstants.OBJ_NEW
			CopyFromDB = True
			Exit Function
		End If
		' 读入数据
		bIsExist = LoadFromDB(lKey)
		If bIsExist Then
			lPriDischargeID = -1 'as copy object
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
					lPriDischargeID = G_objService.DB_GetInsertID(sSQL)
					If lPriDischargeID > 0 Then
						lObjStatus = SysObjStatusConstants.OBJ_INIT
						SaveToDB = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ErrHandle
					End If
					' The row already exists at this point with an empty group number;
					' MakingTsFeeGroupCode switches the state to OBJ_UPDATE if its update fails.
					MakingTsFeeGroupCode()
					' That state turns a successful insert into a False result with an error
					' message, while the new key stays in lPriDischargeID.
					If lObjStatus <> SysObjStatusConstants.OBJ_INIT Then
						strErrorMsg = "更新数据错误!"
						GoTo ErrHandle
					End If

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
	'Purpose: 根据主键号码,或者属性PriDischargeID为条件删除数据,同时删除InputFee
	'**********************************************
	'输入参数：
	'		lKey:主键号码
	' 返回值: True 成功 False 失败
	'**********************************************
	'用法用例：  obj.Delete()
	'**********************************************
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrHandle

		If lKey < 0 Then lKey = lPriDischargeID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		' 删除数据
		Dim sSQL As String
		If G_objService.DB_IsConnect Then
			' The row is loaded first so that the stored group number decides which TsInputFee
			' rows go; a failed load also clears the object.
			If LoadFromDB(lKey) Then
				sSQL = "Delete PriceDischarge Where PriDischargeID= " & lKey & vbCrLf
				' Both deletes go in one batch; the TsInputFee delete is added only when the group
				' number is not empty.
				If strDestFeeGrpNo <> "" Then sSQL = sSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "'"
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

	''' <summary>
	''' Inserts one PriceDisCon per container type of the given price and links each one to this
	''' record.
	''' </summary>
	Public Function CopyConFromPriceMain(ByVal lPriceID As Integer) As Boolean
		Dim obj As New PriceDisCon

		If lPriceID < 0 Then
			strErrorMsg = "lPriceID号码不对"
			CopyConFromPriceMain = False
			Exit Function
		End If

		' Only OBJ_NEW is refused, because its key is -1 and no stored row exists yet; OBJ_INIT
		' and OBJ_UPDATE both pass.
		If lObjStatus = SysObjStatusConstants.OBJ_NEW Then
			strErrorMsg = "当前状态不对,必须先装载!"
			CopyConFromPriceMain = False
			Exit Function
		End If

		obj.SetService(G_objService)
		Dim rs As ADODB.Recordset
		' Container type numbers are first joined into one comma list, so the recordset is closed
		' before any child is saved.
		rs = G_objService.DB_ExecSelectSQL("Select * from PriceCon Where PriceID=" & lPriceID)
		Dim strTmp As String
		strTmp = ""
		While Not rs.EOF
			strTmp = strTmp & G_objService.SB_MyTrim(rs.Fields("ContainerTypeNo").Value) & ","
			rs.MoveNext()
		End While
		rs.Close()

		If strTmp <> "" Then
			' Drops the trailing comma: two rows X and Y give "X,Y,", which becomes "X,Y", a count
			' of 2 and two inserts.
			strTmp = Left(strTmp, Len(strTmp) - 1)
			Dim i As Integer, iCount As Integer
			iCount = G_objService.SB_SeperateGetCount(strTmp, ",")
			For i = 1 To iCount
				' Resets the reused child to key -1 and OBJ_NEW, so each SaveToDB inserts a new
				' row that gets its own fee and group number.
				obj.ClearData()
				obj.DisConTypeNo = G_objService.SB_SeperateGetItem(strTmp, i, ",")
				' After ClearData the setter's ChangeObjStatus leaves the child as OBJ_NEW, so the
				' save is still an insert.
				obj.PriDischargeID = lPriDischargeID
				' The loop stops at the first failed insert; children saved before it stay in the
				' database.
				If Not obj.SaveToDB() Then
					strErrorMsg = "新增数据错误!"
					CopyConFromPriceMain = False
					Exit Function
				End If
			Next i
		End If
		' Also True when the price has no PriceCon rows and nothing was inserted.
		CopyConFromPriceMain = True
	End Function

	'从数据库装载数据
	Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

		On Error GoTo ErrHandle

		LoadDataFromDB = False

		' 读入数据
		Dim rs As ADODB.Recordset
		' The key is an Integer, so it is concatenated into the query without quotes.
		rs = G_objService.DB_ExecSelectSQL("Select * From PriceDischarge Where PriDischargeID = " & lKey)
		If rs.EOF Then
			LoadDataFromDB = False
			rs.Close()
			Exit Function
		Else
			LoadDataFromDB = True
			' Values go straight into the backing fields, bypassing the setters, so loading does
			' not mark the record as changed.
			strDisPortNo = G_objService.SB_MyTrim(rs.Fields("DisPortNo").Value)
			strDestPortNo = G_objService.SB_MyTrim(rs.Fields("DestPortNo").Value)
			strDestFeeGrpNo = G_objService.SB_MyTrim(rs.Fields("DestFeeGrpNo").Value)
			strDestAgentNo = G_objService.SB_MyTrim(rs.Fields("DestAgentNo").Value)
			strDestDaysNote = G_objService.SB_MyTrim(rs.Fields("DestDaysNote").Value)
			strDestPortNote = G_objService.SB_MyTrim(rs.Fields("DestPortNote").Value)
		End If
		rs.Close()
		Exit Function

ErrHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False

	End Function

	'**********************************************
	'Purpose: 获得对象的修改的SQL语句
	'**********************************************
	' <<GetUpdateSQL>>
	Private Function GetUpdateSQL() As String
		' 写更新纪录的语句
		Dim sTmpSQL As String
		sTmpSQL = "Update PriceDischarge Set "

		' Every column is a string, quoted and passed through SB_FormatSQLString; the key goes
		' only into the Where clause.
		sTmpSQL = sTmpSQL & "DisPortNo='" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"

		sTmpSQL = sTmpSQL & "DestPortNo='" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"

		sTmpSQL = sTmpSQL & "DestFeeGrpNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "',"

		sTmpSQL = sTmpSQL & "DestAgentNo='" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"

		sTmpSQL = sTmpSQL & "DestDaysNote='" & G_objService.SB_FormatSQLString(strDestDaysNote) & "',"

		sTmpSQL = sTmpSQL & "DestPortNote='" & G_objService.SB_FormatSQLString(strDestPortNote) & "'"

		sTmpSQL = sTmpSQL & " Where PriDischargeID=" & lPriDischargeID
		GetUpdateSQL = sTmpSQL

	End Function

	'**********************************************
	'Purpose: 组织Insert的sql语句
	'**********************************************
	' <<GetInsertSQL>>
	Private Function GetInsertSQL() As String
		Dim sTmpSQL As String
		' 写入主表数据
		sTmpSQL = "Insert Into PriceDischarge ("

		' The key column is left out because the database assigns it; the column list and the
		' value list must stay in the same order.
		sTmpSQL = sTmpSQL & "DisPortNo,"
		sTmpSQL = sTmpSQL & "DestPortNo,"
		sTmpSQL = sTmpSQL & "DestFeeGrpNo,"
		sTmpSQL = sTmpSQL & "DestAgentNo,"
		sTmpSQL = sTmpSQL & "DestDaysNote,"
		sTmpSQL = sTmpSQL & "DestPortNote"
		sTmpSQL = sTmpSQL & ") Values("

		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDisPortNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDestAgentNo) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDestDaysNote) & "',"
		sTmpSQL = sTmpSQL & "'" & G_objService.SB_FormatSQLString(strDestPortNote) & "'"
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
		lPriDischargeID = -1
		' The key -1 marks "no stored row" to LoadFromDB, Delete and CopyConFromPriceMain.
		strDisPortNo = ""
		strDestPortNo = ""
		strDestFeeGrpNo = ""
		strDestAgentNo = ""
		strDestDaysNote = ""
		strDestPortNote = ""
	End Sub

	' 清除所有数据
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	'Description: 当改变状态属性的时候
	'		属性包括
	'		起运港portNo属性DisPortNo
	'		目的港portNo属性DestPortNo
	'		目的地目的地输入费用组标识DestFeeGrpNo属性DestFeeGrpNo
	'		目的地代理DestAgentNo属性DestAgentNo
	'		目的地DestDaysNote属性DestDaysNote
	'		目的地DestPortNote属性DestPortNote
	'**********************************************
	'Purpose: 当改变状态属性的时候,如果当前的状态是OBJ_INIT状态，则改变状态为OBJ_UPDATE
	'**********************************************
	' <<ChangeObjStatus>>
	Private Sub ChangeObjStatus()
		' 检查数据状态
		Select Case lObjStatus
			' Only OBJ_INIT moves to OBJ_UPDATE; a new record stays OBJ_NEW so it is still
			' inserted.
			Case SysObjStatusConstants.OBJ_NEW
			Case SysObjStatusConstants.OBJ_UPDATE
			Case SysObjStatusConstants.OBJ_INIT
				lObjStatus = SysObjStatusConstants.OBJ_UPDATE
			Case SysObjStatusConstants.OBJ_DEL
		End Select
	End Sub

	' <<MakingTsFeeGroupCode>>
	Private Sub MakingTsFeeGroupCode()
		' 产生标识
		strDestFeeGrpNo = GetFeeGroupNo(FromTypeConst.PriceDis, lPriDischargeID)
		' This runs as a separate update because the insert has already stored the earlier group
		' number. If it fails, the record is left as OBJ_UPDATE so a later save writes it.
		If Not G_objService.DB_ExecUpdateSQL("Update PriceDischarge Set DestFeeGrpNo='" & G_objService.SB_FormatSQLString(strDestFeeGrpNo) & "' Where PriDischargeID = " & lPriDischargeID) Then
			lObjStatus = SysObjStatusConstants.OBJ_UPDATE
		End If
	End Sub
End Class
