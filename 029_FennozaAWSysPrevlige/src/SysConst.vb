' Holds one SysConst row in memory and moves it to and from the database through G_objService,
' which SetService installs and every database method reads. LoadFromDB fills the fields and marks
' the object ocsCurrent. A setter that really changes a value calls ChangeObjStatus, which turns
' ocsCurrent into ocsModified. SaveToDB then builds an INSERT or UPDATE string from the fields.
' CopyFromDB and Delete use the same key fallback as LoadFromDB, where a negative argument means
' the stored ConstIdx, and failures return False after appending to strErrorMsg.
Option Strict Off
Option Explicit On 

Imports ADODB
'##ModelId=2BBA6E4902D0
''' <summary>
''' Business object for one SysConst row. lObjStatus decides what SaveToDB does: ocsNew inserts,
''' ocsModified updates, ocsCurrent sends nothing, and any other state fails.
''' </summary>
Public Class SysConst
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Set to ocsCurrent after a successful load or save, to ocsModified by ChangeObjStatus, and to
	''' ocsNew by ClearData, CopyFromDB and Delete.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Nothing in this class resets it, so each failure appends its text after the earlier ones.
	''' </summary>
	Private strErrorMsg As String

	''' <summary>
	''' Holds 0 after ClearData, -1 after CopyFromDB, and the id returned by DB_GetInsertID after an
	''' insert.
	''' </summary>
	Private lConstIdx As Integer 'Primary
	Private lValidFlag As Integer
	Private lConvertIdx As Integer
	Private lListIdx As Integer
	Private lOrderIdx As Integer
	Private lConstValue As Integer
	Private strLanguage0 As String
	Private strLanguage1 As String
	Private strLanguage2 As String
	Private strNote As String
	''' <summary>
	''' Holds -1 after ClearData, and SaveToDB then skips the SysConstType lookup on insert.
	''' </summary>
	Private lConstTypeID As Integer

	'##ModelId=2BBA6E7803D4
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' A service replaces G_objService only while it reports a live connection; on False the
		' previous service stays in use.
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	Public Sub New()
		' A fresh object starts with the ClearData defaults: ocsNew, ConstIdx 0 and ValidFlag 1.
		Call SetDefaultNew()
	End Sub

	'##ModelId=2BBA6E5B02E4
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' The value is assigned directly, without ChangeObjStatus, so a caller can force any
			' state, including one that SaveToDB rejects.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	'##ModelId=2BBA6E6F00EA
	Public ReadOnly Property ErrorMessage() As String
		Get
			'READ ONLY
			ErrorMessage = strErrorMsg

		End Get
	End Property

	'##ModelId=2BBA6E900398
	Public Property ConstIdx() As Integer
		Get
			' Unlike the other setters, assigning the key does not call ChangeObjStatus. It only
			' chooses the row that LoadFromDB, CopyFromDB or Delete uses when called with no
			' argument.
			ConstIdx = lConstIdx
		End Get
		Set(ByVal Value As Integer)
			'Primary Key
			lConstIdx = Value
		End Set
	End Property

	'##ModelId=2BBA6EEB0261
	Public Property ValidFlag() As Integer
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			' Only a real change calls ChangeObjStatus, so writing back the loaded value keeps an
			' ocsCurrent object from being updated. Every setter below follows the same pattern.
			If lValidFlag <> Value Then
				lValidFlag = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F060195
	Public Property ConvertIdx() As Integer
		Get
			ConvertIdx = lConvertIdx
		End Get
		Set(ByVal Value As Integer)
			If lConvertIdx <> Value Then
				lConvertIdx = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F140349
	Public Property ListIdx() As Integer
		Get
			ListIdx = lListIdx
		End Get
		Set(ByVal Value As Integer)
			If lListIdx <> Value Then
				lListIdx = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F26009C
	Public Property OrderIdx() As Integer
		Get
			OrderIdx = lOrderIdx
		End Get
		Set(ByVal Value As Integer)
			If lOrderIdx <> Value Then
				lOrderIdx = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F3100FA
	Public Property ConstValue() As Integer
		Get
			ConstValue = lConstValue
		End Get
		Set(ByVal Value As Integer)
			If lConstValue <> Value Then
				lConstValue = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F3A00CB
	Public Property Language0() As String
		Get
			Language0 = strLanguage0
		End Get
		Set(ByVal Value As String)
			If strLanguage0 <> Value Then
				strLanguage0 = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F470251
	Public Property Language1() As String
		Get
			Language1 = strLanguage1
		End Get
		Set(ByVal Value As String)
			If strLanguage1 <> Value Then
				strLanguage1 = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F5000CF
	Public Property Language2() As String
		Get
			Language2 = strLanguage2
		End Get
		Set(ByVal Value As String)
			If strLanguage2 <> Value Then
				strLanguage2 = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6F740282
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

	'##ModelId=2BBA6FFC03D9
	Public Property ConstTypeID() As Integer
		Get
			ConstTypeID = lConstTypeID
		End Get
		Set(ByVal Value As Integer)
			If lConstTypeID <> Value Then
				lConstTypeID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'##ModelId=2BBA6E540348
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Load Data By a specific Key
		On Error GoTo errHandle

		' A negative argument falls back to the stored key. After ClearData that key is 0, so a
		' fresh object queries ConstIdx = 0 instead of returning early.
		If lKey < 0 Then
			lKey = lConstIdx
		End If

		' This is reached when the stored key is negative too, for example -1 after CopyFromDB,
		' and no message is recorded.
		If lKey < 0 Then
			Return False
		End If

		LoadFromDB = False
		If G_objService.DB_IsConnect = True Then
			' Load data From Database
			If LoadDataFromDB(lKey) = False Then
				GoTo errHandle
			End If
			' The key comes from the argument only after a successful read, so a later call with
			' no argument rereads the same row.
			lConstIdx = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errHandle
		End If

		' LoadDataFromDB wrote the backing fields, not the properties, so no ChangeObjStatus ran
		' and the object starts unchanged.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
		Exit Function
errHandle:
		' Any failed load resets the fields, so no partly read row remains; the status becomes
		' ocsNew and ConstIdx becomes 0.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'##ModelId=2BBA6E5E0205
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Copy From DB
		If lKey < 0 Then
			lKey = lConstIdx
		End If

		If lKey < 0 Then
			Return False
		ElseIf lKey = lConstIdx And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent Then
			' Data already loaded for this key is reused without rereading. As on the reload
			' path, the key is dropped and the status flips to ocsNew.
			lConstIdx = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
			Return True
		Else
			' This path rereads the row and so discards unsaved edits. An object loaded with key 7
			' and then changed is ocsModified, so CopyFromDB(7) reloads row 7 before turning it
			' into an unsaved copy.
			If LoadFromDB(lKey) = True Then
				lConstIdx = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
				Return True
			Else
				Return False
			End If
		End If

	End Function

	'##ModelId=2BBA6E6501C9
	Public Function SaveToDB() As Boolean
		' Save Current Object State

		Dim strSQL As String

		On Error GoTo errHandle

		If G_objService.DB_IsConnect = True Then
			'保存数据库
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.ocsNew
					' This runs on insert only, and only when the object has a type. ListIdx and
					' ConvertIdx are overwritten with the values from the matching SysConstType
					' row, replacing whatever the properties set; if no such row exists, the set
					' values stay.
					If lConstTypeID > 0 Then
						Dim rsTmp As ADODB.Recordset
						rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysConstType Where ConstTypeID=" & lConstTypeID, False)
						If Not rsTmp.Eof Then
							lListIdx = G_objService.SB_MyVal(rsTmp.Fields("ListIdx").Value)
							lConvertIdx = G_objService.SB_MyVal(rsTmp.Fields("ConvertIdx").Value)
						End If
						rsTmp.Close()
					End If
					strSQL = GetInsertSQL()

					' ConstIdx is not in the insert column list; the new key comes back here. A
					' result of 0 or less counts as failure and leaves the status ocsNew, so a
					' retry inserts again.
					lConstIdx = G_objService.DB_GetInsertID(strSQL, False)

					If lConstIdx > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo errHandle
					End If

				Case CalvoBex.SysConst.SysObjStatusConstants.ocsModified
					' The WHERE clause uses lConstIdx, so the object must still hold the key it
					' was loaded or inserted with.
					strSQL = GetUpdateSQL()

					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
						Return True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo errHandle
					End If

				Case CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
					Return True

				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo errHandle
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errHandle
		End If

		Exit Function
errHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'##ModelId=2BBA6E7C0215
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		' Data Detele From Database.

		Dim strSQL As String

		On Error GoTo errHandle

		If lKey < 0 Then
			lKey = lConstIdx
		End If

		' A missing key records a message here before returning, which the negative-key check in
		' LoadFromDB does not do.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False

		If G_objService.DB_IsConnect = True Then
			' The key may differ from the loaded one. Delete(9) on an object holding row 5 removes
			' row 9, yet this object is still cleared afterwards.
			strSQL = "Delete From SysConst" & " Where ConstIdx= " & lKey

			If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
				'成功删除
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
				Delete = True

			Else
				strErrorMsg = "删除数据错误!"
				GoTo errHandle
			End If

			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errHandle
		End If

		' This runs only after a successful delete and resets every field, so the in-memory copy
		' is gone.
		Call ClearData()
		Exit Function
errHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	'##ModelId=2BBA6E3900DA
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		' Load Data From Database by Key and name

		On Error GoTo errHandle

		Dim rsTmp As ADODB.Recordset
		Dim strSQL As String

		strSQL = "Select * From SysConst Where ConstIdx = " & lKey
		rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

		' A missing row returns a plain False with no message, and LoadFromDB then clears the
		' object.
		If rsTmp.Eof Then
			LoadDataFromDB = False
			rsTmp.Close()
			Exit Function
		End If

		LoadDataFromDB = True
		' Each column passes through the service's SB_MyVal or SB_MyTrim before it is stored in a
		' backing field, so loading does not touch lObjStatus.
		lConstIdx = G_objService.SB_MyVal(rsTmp.Fields("ConstIdx").Value)
		lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
		lConvertIdx = G_objService.SB_MyVal(rsTmp.Fields("ConvertIdx").Value)
		lListIdx = G_objService.SB_MyVal(rsTmp.Fields("ListIdx").Value)
		lOrderIdx = G_objService.SB_MyVal(rsTmp.Fields("OrderIdx").Value)
		lConstValue = G_objService.SB_MyVal(rsTmp.Fields("ConstValue").Value)
		strLanguage0 = G_objService.SB_MyTrim(rsTmp.Fields("Language0").Value)
		strLanguage1 = G_objService.SB_MyTrim(rsTmp.Fields("Language1").Value)
		strLanguage2 = G_objService.SB_MyTrim(rsTmp.Fields("Language2").Value)
		strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)
		lConstTypeID = G_objService.SB_MyVal(rsTmp.Fields("ConstTypeID").Value)
		rsTmp.Close()

		Exit Function

errHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed only when it exists and is still open when the handler runs.
		If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
		Return False
	End Function

	'##ModelId=2BBA6E430145
	Private Function GetUpdateSQL() As String
		' Create SQL sentense for Updating.

		Dim strSQL As String

		strSQL = "Update SysConst Set "
		' Numbers are concatenated bare, and text is quoted after SB_FormatSQLString. For example,
		' ValidFlag 1 and ConvertIdx 0 produce "Update SysConst Set ValidFlag=1,ConvertIdx=0,...".
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		strSQL = strSQL & "ConvertIdx=" & lConvertIdx & ","
		strSQL = strSQL & "ListIdx=" & lListIdx & ","
		strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","
		strSQL = strSQL & "ConstValue=" & lConstValue & ","
		strSQL = strSQL & "Language0='" & G_objService.SB_FormatSQLString(strLanguage0) & "',"
		strSQL = strSQL & "Language1='" & G_objService.SB_FormatSQLString(strLanguage1) & "',"
		strSQL = strSQL & "Language2='" & G_objService.SB_FormatSQLString(strLanguage2) & "',"
		strSQL = strSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & "ConstTypeID=" & lConstTypeID
		strSQL = strSQL & " Where ConstIdx=" & lConstIdx

		GetUpdateSQL = strSQL
	End Function

	'##ModelId=2BBA6E68020B
	Private Function GetInsertSQL() As String
		' Create SQL sentense for Saving new Object.

		Dim strSQL As String

		' The column list and the value list below must keep the same order. ConstIdx is left out
		' because DB_GetInsertID returns it.
		strSQL = "Insert Into SysConst ("
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "ConvertIdx,"
		strSQL = strSQL & "ListIdx,"
		strSQL = strSQL & "OrderIdx,"
		strSQL = strSQL & "ConstValue,"
		strSQL = strSQL & "Language0,"
		strSQL = strSQL & "Language1,"
		strSQL = strSQL & "Language2,"
		strSQL = strSQL & "Note,"
		strSQL = strSQL & "ConstTypeID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lValidFlag & ","
		strSQL = strSQL & lConvertIdx & ","
		strSQL = strSQL & lListIdx & ","
		strSQL = strSQL & lOrderIdx & ","
		strSQL = strSQL & lConstValue & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLanguage0) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLanguage1) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLanguage2) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL = strSQL & lConstTypeID
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function

	'##ModelId=2BBA6E360362
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Data Reset

		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
		' This is 0 here, while SysConstType uses -1, so the negative-key checks in LoadFromDB and
		' Delete do not stop a fresh object.
		lConstIdx = 0
		lValidFlag = 1
		lConvertIdx = 0
		lListIdx = 0
		lOrderIdx = 0
		lConstValue = 0
		strLanguage0 = ""
		strLanguage1 = ""
		strLanguage2 = ""
		strNote = ""
		lConstTypeID = -1

	End Sub

	'##ModelId=2BBA6E490280
	Private Sub SetDefaultNew()
		' Set Default Value for a new Object

		Call ClearData()

	End Sub

	'##ModelId=2BBA6E700018
	Private Sub ChangeObjStatus()
		'Description:
		' lObjStatus:  ocsNew --> ocsNew
		' lObjStatus:  ocsModified --> ocsModified
		' lObjStatus:  ocsCurrent --> ocsModified
		' lObjStatus:  ocsDeleted --> ocsDeleted

		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsNew 'No Action Need
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsModified 'No Action Need
			' Only a loaded, unchanged object gets flagged. An ocsNew object is inserted whole by
			' SaveToDB, so its edits need no extra flag.
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsModified
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsDeleted 'No Action Need
		End Select

	End Sub

End Class
