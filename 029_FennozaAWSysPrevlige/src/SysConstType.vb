' Holds one SysConstType row in memory, with the same life cycle as SysConst. SetService installs
' G_objService, LoadFromDB reads a row and marks it ocsCurrent, changing setters move it to
' ocsModified through ChangeObjStatus, and SaveToDB inserts or updates according to the status.
' The type's ListIdx and ConvertIdx are tied to SysConst rows: SysConst copies them on insert, and
' an update here rewrites them on every SysConst row with this ConstTypeID. ClearData sets the key
' to -1, so LoadFromDB or Delete called with no argument on a fresh object stops before any
' database work.
Option Strict Off
Option Explicit On 

Imports ADODB
Public Class SysConstType
	Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' Set to ocsCurrent after a successful load or save, and to ocsNew after ClearData, CopyFromDB
	''' or Delete.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
	''' <summary>
	''' Nothing here clears it, so each failure appends after earlier messages.
	''' </summary>
	Private strErrorMsg As String

	''' <summary>
	''' Holds -1 after ClearData and CopyFromDB, and the id from DB_GetInsertID after an insert.
	''' </summary>
	Private lConstTypeID As Integer 'Primary
	''' <summary>
	''' SysConst.SaveToDB copies this into new SysConst rows of this type, and an update of this
	''' object pushes it to the existing rows.
	''' </summary>
	Private lListIdx As Integer
	Private lConvertIdx As Integer
	Private strConstTypeName As String
	Private lAppType As Integer
	Private lSystemType As Integer
	Private strTableName As String
	Private strFieldName As String
	Private strConstNote As String

	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		' Only a connected service replaces G_objService; otherwise the old one stays in use.
		If objSvc.DB_IsConnect = True Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	''' <summary>
	''' A fresh object begins as ocsNew with ConstTypeID -1.
	''' </summary>
	Public Sub New()
		'Set Default Value
		Call SetDefaultNew()

	End Sub

	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' The value is assigned directly, bypassing ChangeObjStatus.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg

		End Get
	End Property

	Public Property ConstTypeID() As Integer
		Get
			' Setting the key does not mark the object modified. It only chooses the row that a
			' LoadFromDB, CopyFromDB or Delete call with no argument uses.
			ConstTypeID = lConstTypeID
		End Get
		Set(ByVal Value As Integer)
			'Primary Key
			lConstTypeID = Value
		End Set
	End Property

	Public Property ListIdx() As Integer
		Get
			ListIdx = lListIdx
		End Get
		Set(ByVal Value As Integer)
			' An unchanged value skips ChangeObjStatus, which keeps a loaded object ocsCurrent;
			' every setter below works the same way.
			If lListIdx <> Value Then
				lListIdx = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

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

	Public Property ConstTypeName() As String
		Get
			ConstTypeName = strConstTypeName
		End Get
		Set(ByVal Value As String)
			If strConstTypeName <> Value Then
				strConstTypeName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AppType() As Integer
		Get
			AppType = lAppType
		End Get
		Set(ByVal Value As Integer)
			If lAppType <> Value Then
				lAppType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SystemType() As Integer
		Get
			SystemType = lSystemType
		End Get
		Set(ByVal Value As Integer)
			If lSystemType <> Value Then
				lSystemType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property TableName() As String
		Get
			TableName = strTableName
		End Get
		Set(ByVal Value As String)
			If strTableName <> Value Then
				strTableName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FieldName() As String
		Get
			FieldName = strFieldName
		End Get
		Set(ByVal Value As String)
			If strFieldName <> Value Then
				strFieldName = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ConstNote() As String
		Get
			ConstNote = strConstNote
		End Get
		Set(ByVal Value As String)
			If strConstNote <> Value Then
				strConstNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Load Data By a specific Key
		On Error GoTo errHandle

		' A negative argument falls back to the stored key. On a fresh object that key is -1, so
		' the next check returns False with no message.
		If lKey < 0 Then
			lKey = lConstTypeID
		End If

		If lKey < 0 Then
			Return False
		End If

		LoadFromDB = False
		If G_objService.DB_IsConnect = True Then
			' Load data From Database
			If LoadDataFromDB(lKey) = False Then
				GoTo errHandle
			End If
			' The key is stored only after a successful read, so a later call with no argument
			' rereads the same row.
			lConstTypeID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errHandle
		End If

		' This is reached only when the row was read. The fields were written directly, so the
		' object starts unchanged.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
		Exit Function
errHandle:
		' A failure resets the object to the ClearData defaults, so it keeps no fields from an
		' earlier row or a partial read.
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' Copy From DB

		If lKey < 0 Then
			lKey = lConstTypeID
		End If

		If lKey < 0 Then
			Return False
		ElseIf lKey = lConstTypeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent Then
			' Data already loaded for this key is reused. -1 makes it a copy that SaveToDB inserts
			' as a new row.
			lConstTypeID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
			Return True
		Else
			' Unless the object is the unchanged current row for this key, the row is reread and
			' any edits made through the setters are lost.
			If LoadFromDB(lKey) = True Then
				lConstTypeID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
				Return True
			Else
				Return False
			End If
		End If

	End Function

	Public Function SaveToDB() As Boolean
		' Save Current Object State

		Dim strSQL As String

		On Error GoTo errHandle

		If G_objService.DB_IsConnect = True Then
			'保存数据库
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.ocsNew
					strSQL = GetInsertSQL()

					' A key of 0 or less counts as failure. The status stays ocsNew, and
					' lConstTypeID keeps the returned value.
					lConstTypeID = G_objService.DB_GetInsertID(strSQL, False)

					If lConstTypeID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo errHandle
					End If

				Case CalvoBex.SysConst.SysObjStatusConstants.ocsModified
					strSQL = GetUpdateSQL()

					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						' This pushes the type's ListIdx and ConvertIdx to every SysConst row with
						' this ConstTypeID, matching what SysConst.SaveToDB copies on insert. Its
						' result is not checked, so True follows once the first update succeeds.
						' For example, saving type 4 with ListIdx 2 sets ListIdx=2 on each
						' SysConst row whose ConstTypeID is 4.
						strSQL = "Update SysConst Set ListIdx=" & lListIdx & ",ConvertIdx=" & lConvertIdx & " Where ConstTypeID=" & lConstTypeID
						G_objService.DB_ExecUpdateSQL(strSQL, False)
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

	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		' Data Detele From Database.

		Dim strSQL As String

		On Error GoTo errHandle

		If lKey < 0 Then
			lKey = lConstTypeID
		End If

		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False

		If G_objService.DB_IsConnect = True Then
			' This statement removes only the SysConstType row and leaves SysConst rows with this
			' ConstTypeID alone.
			strSQL = "Delete From SysConstType" & " Where ConstTypeID= " & lKey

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

		' This runs only after a successful delete and resets the object, leaving ConstTypeID at
		' -1.
		Call ClearData()
		Exit Function
errHandle:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		' Load Data From Database by Key and name

		On Error GoTo errHandle

		Dim rsTmp As ADODB.Recordset
		Dim strSQL As String

		strSQL = "Select * From SysConstType Where ConstTypeID = " & lKey
		rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

		' A missing row returns False with no message, and LoadFromDB then clears the object.
		If rsTmp.Eof Then
			LoadDataFromDB = False
			rsTmp.Close()
			Exit Function
		End If

		LoadDataFromDB = True
		' The backing fields are written, not the properties, so loading triggers no status
		' change.
		lConstTypeID = G_objService.SB_MyVal(rsTmp.Fields("ConstTypeID").Value)
		lListIdx = G_objService.SB_MyVal(rsTmp.Fields("ListIdx").Value)
		lConvertIdx = G_objService.SB_MyVal(rsTmp.Fields("ConvertIdx").Value)
		strConstTypeName = G_objService.SB_MyTrim(rsTmp.Fields("ConstTypeName").Value)
		lAppType = G_objService.SB_MyVal(rsTmp.Fields("AppType").Value)
		lSystemType = G_objService.SB_MyVal(rsTmp.Fields("SystemType").Value)
		strTableName = G_objService.SB_MyTrim(rsTmp.Fields("TableName").Value)
		strFieldName = G_objService.SB_MyTrim(rsTmp.Fields("FieldName").Value)
		strConstNote = G_objService.SB_MyTrim(rsTmp.Fields("ConstNote").Value)
		rsTmp.Close()

		Exit Function

errHandle:
		' The recordset is closed only when it exists and is still open.
		If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	Private Function GetUpdateSQL() As String
		' Create SQL sentense for Updating.

		Dim strSQL As String

		strSQL = "Update SysConstType Set "
		' Numbers go in bare, and text goes in quotes after SB_FormatSQLString. The WHERE clause
		' needs the loaded or inserted key in lConstTypeID.
		strSQL = strSQL & "ListIdx=" & lListIdx & ","
		strSQL = strSQL & "ConvertIdx=" & lConvertIdx & ","
		strSQL = strSQL & "ConstTypeName='" & G_objService.SB_FormatSQLString(strConstTypeName) & "',"
		strSQL = strSQL & "AppType=" & lAppType & ","
		strSQL = strSQL & "SystemType=" & lSystemType & ","
		strSQL = strSQL & "TableName='" & G_objService.SB_FormatSQLString(strTableName) & "',"
		strSQL = strSQL & "FieldName='" & G_objService.SB_FormatSQLString(strFieldName) & "',"
		strSQL = strSQL & "ConstNote='" & G_objService.SB_FormatSQLString(strConstNote) & "'"
		strSQL = strSQL & " Where ConstTypeID=" & lConstTypeID

		GetUpdateSQL = strSQL
	End Function

	Private Function GetInsertSQL() As String
		' Create SQL sentense for Saving new Object.

		Dim strSQL As String

		' ConstTypeID is omitted because the key comes back through DB_GetInsertID. The column
		' list and the value list must keep the same order.
		strSQL = "Insert Into SysConstType ("
		strSQL = strSQL & "ListIdx,"
		strSQL = strSQL & "ConvertIdx,"
		strSQL = strSQL & "ConstTypeName,"
		strSQL = strSQL & "AppType,"
		strSQL = strSQL & "SystemType,"
		strSQL = strSQL & "TableName,"
		strSQL = strSQL & "FieldName,"
		strSQL = strSQL & "ConstNote"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lListIdx & ","
		strSQL = strSQL & lConvertIdx & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConstTypeName) & "',"
		strSQL = strSQL & lAppType & ","
		strSQL = strSQL & lSystemType & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTableName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFieldName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConstNote) & "'"
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function

	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		' Data Reset

		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsNew
		' This is -1, not 0, so LoadFromDB and Delete called with no argument fail early on a
		' fresh object.
		lConstTypeID = -1
		lListIdx = 0
		lConvertIdx = 0
		strConstTypeName = ""
		lAppType = 0
		lSystemType = 0
		strTableName = ""
		strFieldName = ""
		strConstNote = ""

	End Sub

	Private Sub SetDefaultNew()
		' Set Default Value for a new Object

		Call ClearData()

	End Sub

	Private Sub ChangeObjStatus()
		'Description:
		' lObjStatus:  ocsNew --> ocsNew
		' lObjStatus:  ocsModified --> ocsModified
		' lObjStatus:  ocsCurrent --> ocsModified
		' lObjStatus:  ocsDeleted --> ocsDeleted

		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsNew 'No Action Need
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsModified 'No Action Need
			' Only an unchanged loaded object is flagged; SaveToDB needs ocsModified before it
			' sends an UPDATE.
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsCurrent
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ocsModified
			Case CalvoBex.SysConst.SysObjStatusConstants.ocsDeleted 'No Action Need
		End Select

	End Sub

End Class
