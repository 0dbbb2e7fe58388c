' Keeps one row of the WMSOutPreItemDtlBC table in memory: it reads the row by key, writes it back
' as an insert or an update, and deletes it. A status field decides what saving does. Setters move
' a loaded object to the modify state, so SaveToDB issues an UPDATE, a new object gets an INSERT,
' and a loaded object with no changes writes nothing. Every database method reads G_objService.
' Deleting a row lowers the quantity of the linked WMSOutPreItemDtl line, and both insert and
' delete ask WMSInItemDtl to recheck totals for the linked inbound line.
Imports ADODB
Imports CalvoBex

Public Class WMSOutPreItemDtlBC
	Inherits SysBaseCargo

	''' <summary>
	''' ClearData resets this to sbsNew, a successful load sets sbsLoadFromDatabase, and
	''' ChangeObjStatus turns a loaded object into sbsModify.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Error handlers append ErrorToString to this text instead of replacing it, and these methods
	''' never clear it, so messages from nested calls pile up.
	''' </summary>
	Private strErrorMsg As String

	''' <summary>
	''' A value of -1 means no stored row yet; ClearData and CopyFromDB set it that way.
	''' </summary>
	Private lOutPreItemDtlBCID As Integer
	Private lOutPreItemDtlID As Integer
	Private lInItemDtlID As Integer
	Private cDtlBarCodeQty As Decimal
	Private lMakeFromType As Integer

	Public Sub New()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' If the service reports no connection, the current G_objService stays unchanged and False is
	''' returned.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Unlike the data setters, this assigns the status directly and does not call
			' ChangeObjStatus.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	Public Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
		Set(ByVal value As String)
			strErrorMsg = value
		End Set
	End Property

	''' <summary>
	''' Setting the key does not mark the object modified, so a later LoadFromDB() with no argument
	''' reads the row with this key.
	''' </summary>
	Public Property OutPreItemDtlBCID() As Integer
		Get
			Return lOutPreItemDtlBCID
		End Get
		Set(ByVal intOutPreItemDtlBCID As Integer)
			lOutPreItemDtlBCID = intOutPreItemDtlBCID
		End Set
	End Property

	Public Property OutPreItemDtlID() As Integer
		Get
			Return lOutPreItemDtlID
		End Get
		Set(ByVal intOutPreItemDtlID As Integer)
			If lOutPreItemDtlID <> intOutPreItemDtlID Then
				lOutPreItemDtlID = intOutPreItemDtlID
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InItemDtlID() As Integer
		Get
			Return lInItemDtlID
		End Get
		Set(ByVal dbInItemDtlID As Integer)
			If lInItemDtlID <> dbInItemDtlID Then
				lInItemDtlID = dbInItemDtlID
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DtlBarCodeQty() As Decimal
		Get
			Return cDtlBarCodeQty
		End Get
		Set(ByVal intDtlBarCodeQty As Decimal)
			If cDtlBarCodeQty <> intDtlBarCodeQty Then
				cDtlBarCodeQty = intDtlBarCodeQty
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakeFromType() As Integer
		Get
			Return lMakeFromType
		End Get
		Set(ByVal intMakeFromType As Integer)
			If lMakeFromType <> intMakeFromType Then
				lMakeFromType = intMakeFromType
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' If no key is passed, the current key is used. If both are negative, the function returns
	''' False and changes neither the fields nor the error text.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ERROR_LABEL

		If lKey < 0 Then lKey = lOutPreItemDtlBCID
		If lKey < 0 Then Exit Function

		LoadFromDB = False
		If G_objService.DB_IsConnect() Then
			If LoadDataFromDB((lKey)) Then
				lOutPreItemDtlBCID = lKey
				LoadFromDB = True
			Else
				GoTo ERROR_LABEL
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ERROR_LABEL
		End If

		lObjStatus = SysConst.SysObjStatusConstants.sbsLoadFromDatabase
		Exit Function

ERROR_LABEL:
		' A failed load wipes the fields through ClearData, so whatever the object held before is
		' lost.
		Call ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		Exit Function
	End Function

	''' <summary>
	''' Turns the object into an unsaved copy of a stored row. If row 57 is already loaded,
	''' CopyFromDB(57) skips the database, sets the key to -1 and the status to sbsNew, and the next
	''' SaveToDB inserts a new row with the same values.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		If lKey < 0 Then lKey = lOutPreItemDtlBCID
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If

		If lKey = lOutPreItemDtlBCID And lObjStatus = SysConst.SysObjStatusConstants.sbsLoadFromDatabase Then
			lOutPreItemDtlBCID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sbsNew
			CopyFromDB = True
			Exit Function
		Else
			If LoadFromDB(lKey) Then
				lOutPreItemDtlBCID = -1
				lObjStatus = SysConst.SysObjStatusConstants.sbsNew
				CopyFromDB = True
				Exit Function
			End If
		End If

		CopyFromDB = False
	End Function


	Public Function SaveToDB() As Boolean
		On Error GoTo ERROR_LABEL

		Dim strSQL As String

		If G_objService.DB_IsConnect() Then

			Select Case lObjStatus

				Case SysConst.SysObjStatusConstants.sbsNew
					strSQL = GetInsertSQL()

					' The returned identity becomes the key. A value of zero or less counts as a
					' failure, and the field keeps that value.
					lOutPreItemDtlBCID = G_objService.DB_GetInsertID(strSQL, False)
					If lOutPreItemDtlBCID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.sbsLoadFromDatabase
						SaveToDB = True
						' After an insert, the linked inbound line's totals are rechecked. A -1
						' link left by ClearData skips this step.
						If lInItemDtlID > 0 Then
							Dim dtl As WMSInItemDtl
							dtl = New WMSInItemDtl
							Call dtl.SetService(G_objService)
							Call dtl.CheckTotal(lInItemDtlID)
						End If
					Else
						strErrorMsg = "新增数据错误!"
						GoTo ERROR_LABEL
					End If

				Case SysConst.SysObjStatusConstants.sbsModify
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
						lObjStatus = SysConst.SysObjStatusConstants.sbsLoadFromDatabase
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo ERROR_LABEL
					End If

				' A loaded row with no changes is not written at all, and the call still returns
				' True.
				Case SysConst.SysObjStatusConstants.sbsLoadFromDatabase
					SaveToDB = True

				' sbsInitial and any other status end up here.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo ERROR_LABEL

			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ERROR_LABEL
		End If
		Exit Function

ERROR_LABEL:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False

	End Function

	''' <summary>
	''' The row is loaded first so that its linked ids and quantity are available for the follow-up
	''' updates. If the load fails, the function returns False with the fields cleared.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ERROR_LABEL

		Dim strSQL As String
		If lKey < 0 Then lKey = lOutPreItemDtlBCID
		If lKey < 0 Then
			strErrorMsg = "请输入编号!"
			Delete = False
			GoTo ERROR_LABEL
		End If

		If Not LoadFromDB(lKey) Then Exit Function

		Delete = False
		If G_objService.DB_IsConnect() Then
			strSQL = "Delete From WMSOutPreItemDtlBC Where OutPreItemDtlBCID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysConst.SysObjStatusConstants.sbsNew
				' If the line holds less than this row's quantity, for example 3 against 4, it is
				' left as it is and no error is reported. The result of the line's SaveToDB is
				' ignored.
				If lOutPreItemDtlID > 0 Then
					Dim dtl As WMSOutPreItemDtl
					dtl = New WMSOutPreItemDtl
					Call dtl.SetService(G_objService)
					If dtl.LoadFromDB(lOutPreItemDtlID) Then
						' Reduce when greater or equal: 10 - 4 leaves 6, and with 4 and 4 the
						' line drops to 0.
						If dtl.PreItemDtlQty >= cDtlBarCodeQty Then
							dtl.PreItemDtlQty = dtl.PreItemDtlQty - cDtlBarCodeQty
							Call dtl.SaveToDB()
						End If
					End If
				End If
				' As with an insert, the inbound line's totals are rechecked after the row is
				' removed.
				If lInItemDtlID > 0 Then
					Dim dtl As WMSInItemDtl
					dtl = New WMSInItemDtl
					Call dtl.SetService(G_objService)
					Call dtl.CheckTotal(lInItemDtlID)
				End If

			Else
				strErrorMsg = "删除数据错误!"
				GoTo ERROR_LABEL
			End If

			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo ERROR_LABEL
		End If

		' After a successful delete, the object returns to an empty new state with key -1.
		Call ClearData(False)

		Exit Function

ERROR_LABEL:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	''' <summary>
	''' Returns False when the SELECT finds no row. Each column is passed through SB_MyVal before it
	''' is stored, and the recordset is closed on every path.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo ERROR_LABEL

		Dim dbSrc As Recordset
		Dim strSQL As String
		strSQL = "Select * From WMSOutPreItemDtlBC Where OutPreItemDtlBCID = " & lKey

		dbSrc = G_objService.DB_ExecSelectSQL(strSQL, False)
		If dbSrc.EOF Then
			dbSrc.Close()
			LoadDataFromDB = False
			Exit Function
		End If

		LoadDataFromDB = True
		lOutPreItemDtlBCID = G_objService.SB_MyVal(dbSrc.Fields.Item("OutPreItemDtlBCID").Value)
		lOutPreItemDtlID = G_objService.SB_MyVal(dbSrc.Fields.Item("OutPreItemDtlID").Value)
		lInItemDtlID = G_objService.SB_MyVal(dbSrc.Fields.Item("InItemDtlID").Value)
		cDtlBarCodeQty = G_objService.SB_MyVal(dbSrc.Fields.Item("DtlBarCodeQty").Value)
		lMakeFromType = G_objService.SB_MyVal(dbSrc.Fields.Item("MakeFromType").Value)
		dbSrc.Close()
		Exit Function

ERROR_LABEL:
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		' Only a recordset that was actually opened is closed here.
		If Not dbSrc Is Nothing AndAlso dbSrc.State = ObjectStateEnum.adStateOpen Then dbSrc.Close()
	End Function

	''' <summary>
	''' Values are joined into the text as numbers, and the key goes only into the WHERE clause.
	''' </summary>
	Friend Function GetUpdateSQL() As String
		Dim strSQL As String
		strSQL = "Update WMSOutPreItemDtlBC Set "
		strSQL = strSQL & "OutPreItemDtlID=" & lOutPreItemDtlID & ","
		strSQL = strSQL & "InItemDtlID=" & lInItemDtlID & ","
		strSQL = strSQL & "DtlBarCodeQty=" & cDtlBarCodeQty & ","
		strSQL = strSQL & "MakeFromType=" & lMakeFromType & ""
		strSQL = strSQL & " Where OutPreItemDtlBCID=" & lOutPreItemDtlBCID
		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' The key column is left out, so the database assigns it and SaveToDB reads it back with
	''' DB_GetInsertID.
	''' </summary>
	Friend Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into WMSOutPreItemDtlBC ("
		strSQL = strSQL & "OutPreItemDtlID,"
		strSQL = strSQL & "InItemDtlID,"
		strSQL = strSQL & "DtlBarCodeQty,"
		strSQL = strSQL & "MakeFromType"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lOutPreItemDtlID & ","
		strSQL = strSQL & lInItemDtlID & ","
		strSQL = strSQL & cDtlBarCodeQty & ","
		strSQL = strSQL & lMakeFromType & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Link ids of -1 fail the greater-than-zero checks in SaveToDB and Delete, so a cleared object
	''' triggers no follow-up updates.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysConst.SysObjStatusConstants.sbsNew
		lOutPreItemDtlBCID = -1
		lOutPreItemDtlID = -1
		lInItemDtlID = -1
		cDtlBarCodeQty = 0
		lMakeFromType = 0
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only a loaded object changes state. A new object stays sbsNew, so its next save is still an
	''' insert, and sbsInitial stays as it is, so SaveToDB rejects it.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus

			Case SysConst.SysObjStatusConstants.sbsInitial

			Case SysConst.SysObjStatusConstants.sbsLoadFromDatabase
				lObjStatus = SysConst.SysObjStatusConstants.sbsModify

			Case SysConst.SysObjStatusConstants.sbsNew

			Case SysConst.SysObjStatusConstants.sbsModify

		End Select
	End Sub

End Class
