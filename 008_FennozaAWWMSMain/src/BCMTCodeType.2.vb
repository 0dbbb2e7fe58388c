' Holds one row of the BCMTCodeType table, keyed by CodeTypeID, and tracks whether that row still
' has to be inserted, updated or nothing at all. ClearData resets the object to STATUS_NEW with ID
' -1. Each field setter calls ChangeObjStatus, which moves a SAVED object to CHANGED. SaveToDB
' picks INSERT, UPDATE or no action from that status. LoadFromDB, SaveToDB and Delete all work
' through G_objService, which SetService sets only when the service is connected, and failures are
' reported through ErrorMessage.
Imports CalvoBex
Imports ADODB
Imports System.Data
Imports Microsoft.VisualBasic

Public Class BCMTCodeType
	Inherits SysBaseCargo

	''' <summary>
	''' Drives SaveToDB: NEW means insert, CHANGED means update, SAVED means nothing to write, and
	''' DELETED (or any other value) makes SaveToDB fail.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Specific messages overwrite this field, while the error handlers append ErrorToString text
	''' to it; ClearData does not reset it, so earlier text can remain.
	''' </summary>
	Private strErrorMsg As String

	''' <summary>
	''' -1 marks a row that is not yet in the table; a successful insert replaces it with the ID the
	''' database returns.
	''' </summary>
	Private lCodeTypeID As Integer
	Private strRemberCode As String
	Private lValidFlag As Integer
	Private strCodeNameC As String
	Private strCodeNameE As String
	Private strCodeVersion As String
	Private strCodeIndex As String
	Private lCodeCount As Integer
	Private strCodeBegin As String
	Private strCodeDescribe As String
	Private strCodeNote As String
	Private strCodeValue As String
	Private lCodeType As Integer
	Private strBelongIdx As String
	Private strBelongVal As String

	'-----------------------------------------------------
	'//方法: New()
	'//目的: 类的初试化
	'-----------------------------------------------------
	Public Sub New()
		MyBase.New()
		' The object starts out empty, with status NEW and ID -1, so a first SaveToDB inserts.
		SetDefaultNew()
	End Sub

	'//方法: SetService()
	'//目的: 设置/获取 连线
	'-----------------------------------------------------
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		' When the service is not connected, the current G_objService is left as it was and the
		' caller gets False.
		If objSvc.DB_IsConnect() Then
			Me.G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	'//用途: 对象状态
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Assigns the status directly without going through ChangeObjStatus, so a caller can
			' force any state, for example CHANGED to force an UPDATE.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	'//用途: 出错讯息
	'//<guid> CF680030-9E9D-4F21-A2FC-9894E42DBB28 </guid>
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return Me.strErrorMsg
		End Get
	End Property

	'//用途: 代码类型编号
	'//<guid> A88F664E-09F4-40BB-9AA2-A7353B376D33 </guid>
	Public Property CodeTypeID() As Integer
		Get
			Return Me.lCodeTypeID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, this does not call ChangeObjStatus, so changing only the
			' ID does not mark the object for saving.
			Me.lCodeTypeID = Value
		End Set
	End Property

	'//用途: 助记码
	'//<guid> 562A865D-6B74-4C31-8823-17D8F58E3086 </guid>
	Public Property RemberCode() As String
		Get
			Return Me.strRemberCode
		End Get
		Set(ByVal Value As String)
			' Only a real change marks the object. Assigning the same value leaves a SAVED object
			' SAVED, so SaveToDB issues no UPDATE for it.
			If Me.strRemberCode <> Value Then
				Me.strRemberCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 有效标识，0为无效，1为有效
	'//<guid> C18D6947-2DBB-48BA-A7A6-6A37C5A0D55F </guid>
	Public Property ValidFlag() As Integer
		Get
			Return Me.lValidFlag
		End Get
		Set(ByVal Value As Integer)
			If Me.lValidFlag <> Value Then
				Me.lValidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 中文名称
	'//<guid> 24FF36FB-513D-46A9-BB95-A91CC017B3D1 </guid>
	Public Property CodeNameC() As String
		Get
			Return Me.strCodeNameC
		End Get
		Set(ByVal Value As String)
			If Me.strCodeNameC <> Value Then
				Me.strCodeNameC = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 英文名称
	'//<guid> 093D50CF-24A8-4C10-9810-A528705BE667 </guid>
	Public Property CodeNameE() As String
		Get
			Return Me.strCodeNameE
		End Get
		Set(ByVal Value As String)
			If Me.strCodeNameE <> Value Then
				Me.strCodeNameE = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 版本号
	'//<guid> 4B0511F8-3CFC-49EA-AE92-EDE1DC2C46A3 </guid>
	Public Property CodeVersion() As String
		Get
			Return Me.strCodeVersion
		End Get
		Set(ByVal Value As String)
			If Me.strCodeVersion <> Value Then
				Me.strCodeVersion = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 索引号
	'//<guid> 3C740FFB-8D2E-4B2A-BC4D-77DD1D295CBC </guid>
	Public Property CodeIndex() As String
		Get
			Return Me.strCodeIndex
		End Get
		Set(ByVal Value As String)
			If Me.strCodeIndex <> Value Then
				Me.strCodeIndex = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 代码数量, 大于0
	'//<guid> A06A34BD-763A-45EF-9478-61415BEB9BA8 </guid>
	Public Property CodeCount() As Integer
		Get
			Return Me.lCodeCount
		End Get
		Set(ByVal Value As Integer)
			If Me.lCodeCount <> Value Then
				Me.lCodeCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 开始值, 大于等于0
	'//<guid> 89BE8608-1A1D-41A3-8E5F-5D90A1C4220D </guid>
	Public Property CodeBegin() As String
		Get
			Return Me.strCodeBegin
		End Get
		Set(ByVal Value As String)
			If Me.strCodeBegin <> Value Then
				Me.strCodeBegin = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 描述说明
	'//<guid> 8AE05250-377E-42CC-94A8-31B3CC700C53 </guid>
	Public Property CodeDescribe() As String
		Get
			Return Me.strCodeDescribe
		End Get
		Set(ByVal Value As String)
			If Me.strCodeDescribe <> Value Then
				Me.strCodeDescribe = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 备注
	'//<guid> 0E78D48A-76EF-4CAB-9EFE-137152544BBE </guid>
	Public Property CodeNote() As String
		Get
			Return Me.strCodeNote
		End Get
		Set(ByVal Value As String)
			If Me.strCodeNote <> Value Then
				Me.strCodeNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 值序列, 逗号分隔
	'//<guid> 2C89FE82-B56B-4FBE-A720-78256BC23FAC </guid>
	Public Property CodeValue() As String
		Get
			Return Me.strCodeValue
		End Get
		Set(ByVal Value As String)
			If Me.strCodeValue <> Value Then
				Me.strCodeValue = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 类型编号
	'//<guid> 9FC8319B-6D63-44CD-8328-706DF2EE3A4A </guid>
	Public Property CodeType() As Integer
		Get
			Return Me.lCodeType
		End Get
		Set(ByVal Value As Integer)
			If Me.lCodeType <> Value Then
				Me.lCodeType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 限制编号, 逗号分隔
	'//<guid> D6C3845E-6637-4B41-8293-9AC8D1D1BA71 </guid>
	Public Property BelongIdx() As String
		Get
			Return Me.strBelongIdx
		End Get
		Set(ByVal Value As String)
			If Me.strBelongIdx <> Value Then
				Me.strBelongIdx = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//用途: 用户限制
	'//<guid> 172B281C-0AFF-4999-8332-E67A2F6783D1 </guid>
	Public Property BelongVal() As String
		Get
			Return Me.strBelongVal
		End Get
		Set(ByVal Value As String)
			If Me.strBelongVal <> Value Then
				Me.strBelongVal = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'//方法: LoadFromDB()
	'//用途: 读取数据
	'//返回: 成功或失败
	'-----------------------------------------------------
	'//<guid> 11144737-42C6-45EA-907A-4A4F2D32B138 </guid>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHand

		' The default of -1 means "use the current ID". A new object still holds -1, so it returns
		' False here without setting any error message.
		If lKey < 0 Then
			lKey = Me.lCodeTypeID
		End If
		If lKey < 0 Then
			Return False
		End If

		LoadFromDB = False
		If Me.G_objService.DB_IsConnect() Then
			' A missing row makes LoadDataFromDB return False, which sends control to the handler,
			' so "not found" ends the same way as a database error.
			If LoadDataFromDB(lKey) = False Then GoTo ErrorHand

			Me.lCodeTypeID = lKey
			LoadFromDB = True
		Else
			Me.strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If

		' Marking the object SAVED after a load is what lets later setter calls move it to
		' CHANGED.
		Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_SAVED
		Exit Function

ErrorHand:
		' A failed load wipes all fields and resets the status to NEW, so values held before the
		' call are lost.
		Call ClearData()
		Me.strErrorMsg += ErrorToString()
		Return False
	End Function

	'//<guid> 13D4EA53-80E4-4879-8065-F0739A9037BD </guid>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' CopyFromDB turns a stored row into a new, unsaved duplicate. With ID -1 and status NEW,
		' the next SaveToDB inserts a second row.
		If lKey < 0 Then
			lKey = Me.lCodeTypeID
		End If

		If lKey < 0 Then
			Return False
		ElseIf lKey = Me.lCodeTypeID And lObjStatus = SysConst.SysObjStatusConstants.STATUS_SAVED Then
			Me.lCodeTypeID = -1
			Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
			Return True
		ElseIf LoadFromDB(lKey) Then
			Me.lCodeTypeID = -1
			Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW
			Return True
		Else
			Return False
		End If
	End Function

	'//方法: SaveToDB()
	'//用途: 保存数据
	'//返回: 成功或失败
	'//-----------------------------------------------------
	'//<guid> 28CBBA43-FA05-452F-AAEA-3EFE3A0AFA62 </guid>
	Public Function SaveToDB() As Boolean
		On Error GoTo ErrorHand

		SaveToDB = False
		If Me.G_objService.DB_IsConnect() Then
			Dim strSQL As String

			' The status alone decides the statement, so setters must have run ChangeObjStatus for
			' an edit to reach the database.
			Select Case Me.lObjStatus
				Case SysConst.SysObjStatusConstants.STATUS_NEW
					strSQL = GetInsertSQL()
					' The new ID comes back from the insert call; a value of 0 or less is treated
					' as failure and the status stays NEW.
					Me.lCodeTypeID = Me.G_objService.DB_GetInsertID(strSQL, False)
					If Me.lCodeTypeID > 0 Then
						Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_SAVED
						SaveToDB = True
					Else
						Me.strErrorMsg = "新增数据错误!"
						GoTo ErrorHand
					End If

				Case SysConst.SysObjStatusConstants.STATUS_CHANGED
					strSQL = GetUpdateSQL()
					If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_SAVED
						SaveToDB = True
					Else
						Me.strErrorMsg = "更新数据错误!"
						GoTo ErrorHand
					End If

				' Nothing has changed since the last load or save, so no SQL is sent and the call
				' still succeeds.
				Case SysConst.SysObjStatusConstants.STATUS_SAVED
					SaveToDB = True

				' This covers DELETED, which Delete leaves only briefly before ClearData resets it
				' to NEW.
				Case Else
					Me.strErrorMsg = "当前对象状态错误!"
					GoTo ErrorHand
			End Select
		Else
			Me.strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If
		Exit Function

ErrorHand:
		Me.strErrorMsg += ErrorToString()
		Return False
	End Function

	'//方法: Delete()
	'//用途: 删除数据
	'//返回: 成功或失败(数据不存在仍返回True)
	'-----------------------------------------------------
	'//<guid> C17CD5DB-2223-4A78-AC18-7872C59B7F9D </guid>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHand

		If lKey < 0 Then
			lKey = Me.lCodeTypeID
		End If
		' A missing key returns False directly, without passing through the handler, so only this
		' message is stored.
		If lKey < 0 Then
			Delete = False
			Me.strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False
		If Me.G_objService.DB_IsConnect() Then
			Dim strSQL As String
			' The key is an Integer, so it is joined into the SQL as plain digits.
			strSQL = "Delete From BCMTCodeType Where CodeTypeID= " & lKey

			If Me.G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_DELETED
				Delete = True
			Else
				Me.strErrorMsg = "删除数据错误!"
				GoTo ErrorHand
			End If

			Delete = True
		Else
			Me.strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If

		' After a successful delete the fields are reset, so the final status is NEW with ID -1
		' rather than DELETED, and the object can be reused as a new record.
		Call ClearData()
		Exit Function

ErrorHand:
		Me.strErrorMsg += ErrorToString()
		Return False
	End Function

	'//方法: LoadDataFromDB
	'//用途: 读取数据
	'//返回: 是否存在
	'-----------------------------------------------------
	'//<guid> 226822FF-2539-4EA5-A319-F90DF4BD78D6 </guid>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim DataTable As Recordset
		Dim strSQL As String

		On Error GoTo ErrorHand

		' The key is an Integer joined as digits; at most one row is expected per key, and only
		' the first is read.
		strSQL = "Select * From BCMTCodeType Where CodeTypeID = " & lKey
		DataTable = G_objService.DB_ExecSelectSQL(strSQL, False)

		With DataTable
			' EOF on the first read means no row has this key. The recordset is closed and False
			' is returned without an error message.
			If .EOF Then
				LoadDataFromDB = False
				.Close()
				Exit Function
			End If

			LoadDataFromDB = True

			' Each column is read through the service helpers into its field directly, bypassing
			' the setters, so loading does not change the status.
			Me.lCodeTypeID = G_objService.SB_MyVal(.Fields("CodeTypeID").Value)
			Me.strRemberCode = G_objService.SB_MyTrim(.Fields("RemberCode").Value)
			Me.lValidFlag = G_objService.SB_MyVal(.Fields("ValidFlag").Value)
			Me.strCodeNameC = G_objService.SB_MyTrim(.Fields("CodeNameC").Value)
			Me.strCodeNameE = G_objService.SB_MyTrim(.Fields("CodeNameE").Value)
			Me.strCodeVersion = G_objService.SB_MyTrim(.Fields("CodeVersion").Value)
			Me.strCodeIndex = G_objService.SB_MyTrim(.Fields("CodeIndex").Value)
			Me.lCodeCount = G_objService.SB_MyVal(.Fields("CodeCount").Value)
			Me.strCodeBegin = G_objService.SB_MyTrim(.Fields("CodeBegin").Value)
			Me.strCodeDescribe = G_objService.SB_MyTrim(.Fields("CodeDescribe").Value)
			Me.strCodeNote = G_objService.SB_MyTrim(.Fields("CodeNote").Value)
			Me.strCodeValue = G_objService.SB_MyTrim(.Fields("CodeValue").Value)
			Me.lCodeType = G_objService.SB_MyVal(.Fields("CodeType").Value)
			Me.strBelongIdx = G_objService.SB_MyTrim(.Fields("BelongIdx").Value)
			Me.strBelongVal = G_objService.SB_MyTrim(.Fields("BelongVal").Value)
		End With
		DataTable.Close()
		Exit Function

ErrorHand:
		Me.strErrorMsg += ErrorToString()
		' On an error the recordset may still be open, so it is closed here unless it was never
		' created or is already closed.
		If Not DataTable Is Nothing AndAlso DataTable.State <> ObjectStateEnum.adStateClosed Then DataTable.Close()
		Return False
	End Function

	'//<guid> E8ECDE3D-38B9-42CB-84C4-E204912B76EE </guid>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		' Every column except the key is written, so the UPDATE overwrites the whole row with the
		' current fields, not just those that changed.
		strSQL = "Update BCMTCodeType Set "
		' String fields go through SB_FormatSQLString and are wrapped in single quotes; integer
		' fields are joined unquoted, for example ValidFlag=1 gives "ValidFlag=1,".
		strSQL += "RemberCode='" & Me.G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
		strSQL += "ValidFlag=" & Me.lValidFlag & ","
		strSQL += "CodeNameC='" & Me.G_objService.SB_FormatSQLString(Me.strCodeNameC) & "',"
		strSQL += "CodeNameE='" & Me.G_objService.SB_FormatSQLString(Me.strCodeNameE) & "',"
		strSQL += "CodeVersion='" & Me.G_objService.SB_FormatSQLString(Me.strCodeVersion) & "',"
		strSQL += "CodeIndex='" & Me.G_objService.SB_FormatSQLString(Me.strCodeIndex) & "',"
		strSQL += "CodeCount=" & Me.lCodeCount & ","
		strSQL += "CodeBegin='" & Me.G_objService.SB_FormatSQLString(Me.strCodeBegin) & "',"
		strSQL += "CodeDescribe='" & Me.G_objService.SB_FormatSQLString(Me.strCodeDescribe) & "',"
		strSQL += "CodeNote='" & Me.G_objService.SB_FormatSQLString(Me.strCodeNote) & "',"
		strSQL += "CodeValue='" & Me.G_objService.SB_FormatSQLString(Me.strCodeValue) & "',"
		strSQL += "CodeType=" & Me.lCodeType & ","
		strSQL += "BelongIdx='" & Me.G_objService.SB_FormatSQLString(Me.strBelongIdx) & "',"
		strSQL += "BelongVal='" & Me.G_objService.SB_FormatSQLString(Me.strBelongVal) & "'"
		' The row is chosen by the current lCodeTypeID. Because the ID setter does not mark a
		' change, editing only the ID and saving sends no UPDATE at all.
		strSQL += " Where CodeTypeID=" & Me.lCodeTypeID

		Return strSQL
	End Function

	'//<guid> 5FAB2192-A36D-411F-A087-CC979484ED19 </guid>
	Private Function GetInsertSQL() As String
		Dim strSQL As String

		' CodeTypeID is left out of the column list because SaveToDB takes the new ID from
		' DB_GetInsertID. The column names and the values below must stay in the same order, 14 of
		' each.
		strSQL = "Insert Into BCMTCodeType ("
		strSQL += "RemberCode,"
		strSQL += "ValidFlag,"
		strSQL += "CodeNameC,"
		strSQL += "CodeNameE,"
		strSQL += "CodeVersion,"
		strSQL += "CodeIndex,"
		strSQL += "CodeCount,"
		strSQL += "CodeBegin,"
		strSQL += "CodeDescribe,"
		strSQL += "CodeNote,"
		strSQL += "CodeValue,"
		strSQL += "CodeType,"
		strSQL += "BelongIdx,"
		strSQL += "BelongVal"
		strSQL += ") Values("
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strRemberCode) & "',"
		' Integer fields are joined unquoted here too, for example CodeCount 10 becomes "10,".
		strSQL += Me.lValidFlag & ","
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeNameC) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeNameE) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeVersion) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeIndex) & "',"
		strSQL += Me.lCodeCount & ","
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeBegin) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeDescribe) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeNote) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strCodeValue) & "',"
		strSQL += Me.lCodeType & ","
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strBelongIdx) & "',"
		strSQL += "'" & Me.G_objService.SB_FormatSQLString(Me.strBelongVal) & "'"
		strSQL += ")"

		Return strSQL
	End Function

	'//方法: ClearData()
	'//用途: 清除数据
	'//-----------------------------------------------------
	'//<guid> C94F2AB9-D0D0-4958-9B6C-D175B819EEB9 </guid>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

		' Fields are written directly rather than through the setters, so clearing never triggers
		' ChangeObjStatus and the object ends up NEW.
		Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_NEW

		' Integers are reset to 0 and strings to empty text, except the ID, which becomes -1 to
		' mark the row as unsaved.
		Me.lCodeTypeID = -1
		Me.strRemberCode = ""
		Me.lValidFlag = 0
		Me.strCodeNameC = ""
		Me.strCodeNameE = ""
		Me.strCodeVersion = ""
		Me.strCodeIndex = ""
		Me.lCodeCount = 0
		Me.strCodeBegin = ""
		Me.strCodeDescribe = ""
		Me.strCodeNote = ""
		Me.strCodeValue = ""
		Me.lCodeType = 0
		Me.strBelongIdx = ""
		Me.strBelongVal = ""
	End Sub

	'//方法: SetDefaultNew()
	'//用途: 新增加类的初试值
	'//-----------------------------------------------------
	'//<guid> FBCEBE64-177E-498F-B546-8411EF154FA4 </guid>
	Private Sub SetDefaultNew()
		' Construction relies on ClearData for every default value, so a new object and a cleared
		' one start the same way.
		Call ClearData()
	End Sub

	'---------------------------------------------------
	'//方法: ChangeObjStatus()
	'//用途: 改变对象的状态, 由Saved改成Changed
	'//-----------------------------------------------------
	'//<guid> E5EBCC19-CEF2-4ACD-9784-C5CC8860F164 </guid>
	Private Sub ChangeObjStatus()
		' Only SAVED moves to CHANGED. NEW stays NEW, so an unsaved object is still inserted;
		' CHANGED and DELETED are left as they are.
		Select Case Me.lObjStatus
			Case SysConst.SysObjStatusConstants.STATUS_NEW
			Case SysConst.SysObjStatusConstants.STATUS_CHANGED

			Case SysConst.SysObjStatusConstants.STATUS_SAVED
				Me.lObjStatus = SysConst.SysObjStatusConstants.STATUS_CHANGED

			Case SysConst.SysObjStatusConstants.STATUS_DELETED
		End Select
	End Sub

End Class
