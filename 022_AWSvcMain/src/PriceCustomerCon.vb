Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' Mirrors one PriCustomerCon row with the same New, Change and Load lifecycle as the air price
''' class. Call SetService first, then load, edit and save, or fill the fields and insert.
''' </summary>
Public Class PriceCustomerCon
	Inherits CalvoBex.SysBaseCargo

	'数据对象
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants 'Local copy
	Private strErrorMsg As String
	''' <summary>
	''' Exposed read-only, so only LoadFromDB and a successful insert in SaveToDB set it. It holds
	''' -1 before either has run and after ClearData.
	''' </summary>
	Private lPriCustomerConID As Integer
	Private lPriCustomerID As Integer
	Private strContainerTypeNo As String
	Private lContainerCount As Integer

	Private Sub Class_Initialize_Renamed()
		SetDefaultNew()
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub

	''' <summary>
	''' Keeps the previous server and returns False when the given one reports no connection.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	'------------------------------------------------
	'属性能
	'------------------------------------------------

	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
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

	Public ReadOnly Property PriCustomerConID() As Integer
		Get
			PriCustomerConID = lPriCustomerConID
		End Get
	End Property

	Public Property PriCustomerID() As Integer
		Get
			PriCustomerID = lPriCustomerID
		End Get
		Set(ByVal Value As Integer)
			' A different value flips a loaded object to Change through ChangeObjStatus. An
			' identical value leaves the status alone, as in the other setters.
			If lPriCustomerID <> Value Then
				lPriCustomerID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ContainerTypeNo() As String
		Get
			ContainerTypeNo = strContainerTypeNo
		End Get
		Set(ByVal Value As String)
			If strContainerTypeNo <> Value Then
				strContainerTypeNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ContainerCount() As Integer
		Get
			ContainerCount = lContainerCount
		End Get
		Set(ByVal Value As Integer)
			If lContainerCount <> Value Then
				lContainerCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'------------------------------------------------
	'对象方法
	'------------------------------------------------

	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHand

		If lKey < 0 Then
			lKey = lPriCustomerConID
		End If
		' With no usable key (the default argument and a cleared key of -1), the call returns
		' False with no message and changes nothing.
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If

		LoadFromDB = False
		If G_objService.DB_IsConnect() Then
			If Not LoadDataFromDB(lKey) Then
				GoTo ErrorHand
			End If
			' The key comes from the argument because LoadDataFromDB does not read the ID column.
			lPriCustomerConID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If

		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
		Exit Function
ErrorHand:
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
		' Any failure, including a missing row, resets the object to New with key -1 and wipes any
		' previously loaded data.
		ClearData()
		Exit Function
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lPriCustomerConID
		End If
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lPriCustomerConID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad Then
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
		Else
			' Unlike the air price class, this path keeps the loaded key in lPriCustomerConID.
			' Only SaveToDB's insert, which runs because the status is New, replaces it with the
			' new row's ID.
			If LoadFromDB(lKey) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function

	Public Function SaveToDB() As Boolean
		On Error GoTo ErrorHand
		Dim strSQL As String = ""

		If Not G_objService.DB_IsConnect() Then
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If

		' New inserts, Change updates by lPriCustomerConID, Load reports success without writing,
		' and any other state fails.
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
				strSQL = GetInsertSQL()
				' A returned key of 0 or below counts as a failed insert and leaves the status at
				' New.
				lPriCustomerConID = G_objService.DB_GetInsertID(strSQL, False)
				If lPriCustomerConID > 0 Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
					SaveToDB = True
				Else
					strErrorMsg = "新增数据错误!"
					GoTo ErrorHand
				End If

			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChange
				strSQL = GetUpdateSQL()
				If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
					lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
					SaveToDB = True
				Else
					strErrorMsg = "更新数据错误!"
					GoTo ErrorHand
				End If

			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
				SaveToDB = True

			Case Else
				strErrorMsg = "当前对象状态错误!"
				GoTo ErrorHand

		End Select

		Exit Function
ErrorHand:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
		Exit Function
	End Function

	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHand
		Dim strSQL As String

		If lKey < 0 Then
			lKey = lPriCustomerConID
		End If
		' With key -1, Delete stops with a message instead of running a statement.
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False

		If G_objService.DB_IsConnect() Then
			strSQL = "Delete PriCustomerCon Where PriCustomerConID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo ErrorHand
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ErrorHand
		End If

		' The object is cleared after any successful delete, even when lKey named a different row.
		Call ClearData()
		Exit Function

ErrorHand:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
		Exit Function
	End Function

	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo ErrorHand

		Dim rsTmp As Recordset
		Dim strSQL As String

		strSQL = "Select * From PriCustomerCon Where PriCustomerConID = " & lKey
		rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		With rsTmp
			' No matching row gives False without a runtime error and leaves the fields as they
			' were; LoadFromDB's error path then clears them.
			If .EOF Then
				LoadDataFromDB = False
				.Close()
				Exit Function
			Else
				LoadDataFromDB = True
			End If
			lPriCustomerID = G_objService.SB_MyVal(.Fields("PriCustomerID").Value)
			strContainerTypeNo = G_objService.SB_MyTrim(.Fields("ContainerTypeNo").Value)
			lContainerCount = G_objService.SB_MyVal(.Fields("ContainerCount").Value)
			.Close()

		End With
		Exit Function

ErrorHand:
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
		LoadDataFromDB = False
		Exit Function
	End Function

	''' <summary>
	''' Every column is written and the row is targeted by lPriCustomerConID. Example: PriCustomerID
	''' 7, ContainerTypeNo X and ContainerCount 2 for key 15 give "Update PriCustomerCon Set
	''' PriCustomerID=7,ContainerTypeNo='X',ContainerCount=2 Where PriCustomerConID=15".
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		strSQL = "Update PriCustomerCon Set "
		strSQL = strSQL & "PriCustomerID=" & lPriCustomerID & ","
		strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSQL = strSQL & "ContainerCount=" & lContainerCount & ""
		strSQL = strSQL & " Where PriCustomerConID=" & lPriCustomerConID
		GetUpdateSQL = strSQL
	End Function

	Private Function GetInsertSQL() As String
		Dim strSQL As String

		' Column names and values must stay in the same order. The key is left out because
		' DB_GetInsertID returns it.
		strSQL = "Insert Into PriCustomerCon ("
		strSQL = strSQL & "PriCustomerID,"
		strSQL = strSQL & "ContainerTypeNo,"
		strSQL = strSQL & "ContainerCount"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lPriCustomerID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSQL = strSQL & lContainerCount & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets the keys to -1, the type to empty and the count to 0, and sets the status to New. The
	''' constructor reaches this state through SetDefaultNew.
	''' </summary>
	Public Sub ClearData()
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

		lPriCustomerConID = -1
		lPriCustomerID = -1
		strContainerTypeNo = ""
		lContainerCount = 0
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only a loaded object becomes Change on edit; New keeps its pending insert and Void is left
	''' as it is.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChange

			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusChange

			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusVoid

		End Select
	End Sub
End Class
