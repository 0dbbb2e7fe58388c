' Holds one row of the MyStoreOutPreItem table in memory and keeps it in step with the database
' through the connection kept in G_objService, which every database method here reads and
' SetService sets. The status field records whether the next SaveToDB must insert, update or do
' nothing: ClearData starts it as insert, a successful load or save makes it normal, and a changed
' property moves normal to update. LoadFromDB fills the fields, CopyFromDB turns a loaded row into
' a new unsaved one, and Delete removes a row by key. MakeToStoreInItem loads a pre-out item,
' checks total stock, then has WMSOut draw that quantity from stock rows, earliest first, writing
' one out record per row it uses.
Option Strict Off
Option Explicit On
Imports ADODB
Imports CalvoBex.SysConst
Public Class MyStoreOutPreItem
	'local variable(s) to hold property value(s)
	Private lObjStatus As SysObjStatusConstants

	''' <summary>
	''' Only ever appended to, never reset here, so it may hold messages from earlier failed calls.
	''' </summary>
	Private strErrorMsg As String 'local copy

	''' <summary>
	''' Row key; -1 means no database row yet, and SaveToDB sets it from the new insert ID.
	''' </summary>
	Private lMyOutPreItemID As Integer 'local copy
	Private lMyOutPreMainID As Integer 'local copy
	Private strCargoNo As String 'local copy
	Private lPreOutQty As Integer 'local copy
	Private lPreStautsType As Integer 'local copy
	Private strPreCheckPersonNo As String 'local copy
	Private dtPreCheckDate As Date 'local copy
	Private cOutUnitPrice As Decimal 'local copy
	Private cOutAmountPrice As Decimal 'local copy
	Private strPreOutNote As String 'local copy

	Public Sub New()
		MyBase.New()
		Call SetDefaultNew()
	End Sub

	''' <summary>
	''' Keeps the server only when it reports a live connection; otherwise the shared one is left as
	''' it was and False is returned.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function

	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Assigns directly, without ChangeObjStatus, so callers can force a state such as
			' insert.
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
	''' <summary>
	''' Unlike the other setters, changing the key does not mark the object as changed.
	''' </summary>
	Public Property MyOutPreItemID() As Integer
		Get
			MyOutPreItemID = lMyOutPreItemID
		End Get
		Set(ByVal Value As Integer)
			lMyOutPreItemID = Value
		End Set
	End Property


	Public Property MyOutPreMainID() As Integer
		Get
			MyOutPreMainID = lMyOutPreMainID
		End Get
		Set(ByVal Value As Integer)
			' Each setter compares first, so setting the same value leaves a normal object normal
			' and SaveToDB then writes nothing.
			If lMyOutPreMainID <> Value Then
				lMyOutPreMainID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property CargoNo() As String
		Get
			CargoNo = strCargoNo
		End Get
		Set(ByVal Value As String)
			If strCargoNo <> Value Then
				strCargoNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property PreOutQty() As Integer
		Get
			PreOutQty = lPreOutQty
		End Get
		Set(ByVal Value As Integer)
			If lPreOutQty <> Value Then
				lPreOutQty = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property PreStautsType() As Integer
		Get
			PreStautsType = lPreStautsType
		End Get
		Set(ByVal Value As Integer)
			If lPreStautsType <> Value Then
				lPreStautsType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property PreCheckPersonNo() As String
		Get
			PreCheckPersonNo = strPreCheckPersonNo
		End Get
		Set(ByVal Value As String)
			If strPreCheckPersonNo <> Value Then
				strPreCheckPersonNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property PreCheckDate() As Date
		Get
			PreCheckDate = dtPreCheckDate
		End Get
		Set(ByVal Value As Date)
			If dtPreCheckDate <> Value Then
				dtPreCheckDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property OutUnitPrice() As Decimal
		Get
			OutUnitPrice = cOutUnitPrice
		End Get
		Set(ByVal Value As Decimal)
			If cOutUnitPrice <> Value Then
				cOutUnitPrice = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property OutAmountPrice() As Decimal
		Get
			OutAmountPrice = cOutAmountPrice
		End Get
		Set(ByVal Value As Decimal)
			If cOutAmountPrice <> Value Then
				cOutAmountPrice = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property


	Public Property PreOutNote() As String
		Get
			PreOutNote = strPreOutNote
		End Get
		Set(ByVal Value As String)
			If strPreOutNote <> Value Then
				strPreOutNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	''' <summary>
	''' With no argument the current key is used; a key still negative returns False and changes
	''' nothing.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1

		If lKey < 0 Then
			lKey = lMyOutPreItemID
		End If
		If lKey < 0 Then Exit Function

		Dim bResult As Boolean = False

		' On success the key is adopted and the state becomes normal, as the fields now match the
		' stored row.
		If G_objService.DB_IsConnect() Then
			If Me.LoadDataFromDB(lKey) Then
				lMyOutPreItemID = lKey
				bResult = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		lObjStatus = SysObjStatusConstants.sysNormal

		LoadFromDB = bResult
		Exit Function
' Any failure, including a missing row, resets every field through ClearData, so a failed load
' leaves a blank insert-state object, not the old values.
L1:
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	''' <summary>
	''' Afterwards the object keeps the loaded values but has key -1 and insert state, so the next
	''' SaveToDB writes them as a new row.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lMyOutPreItemID
		End If
		If lKey < 0 Then Exit Function
		' When this key is already loaded and unchanged, its key is dropped and it is switched to
		' insert, without reading the database again.
		If lKey = lMyOutPreItemID And lObjStatus = SysObjStatusConstants.sysNormal Then
			lMyOutPreItemID = -1
			lObjStatus = SysObjStatusConstants.sysInsert
			CopyFromDB = True
		Else
			If Me.LoadFromDB(lKey) Then
				lMyOutPreItemID = -1
				lObjStatus = SysObjStatusConstants.sysInsert
				CopyFromDB = True
			Else
				CopyFromDB = False
			End If
		End If
	End Function

	''' <summary>
	''' Result depends on state: insert runs GetInsertSQL and takes the returned ID, which must be
	''' above 0; update runs GetUpdateSQL against the current key; normal writes nothing and returns
	''' True; any other state fails.
	''' </summary>
	Public Function SaveToDB() As Boolean
		On Error GoTo L1

		Dim bResult As Boolean = False

		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case SysObjStatusConstants.sysInsert
					Dim strSQL As String
					strSQL = GetInsertSQL()
					lMyOutPreItemID = G_objService.DB_GetInsertID(strSQL, False)
					If lMyOutPreItemID > 0 Then
						lObjStatus = SysObjStatusConstants.sysNormal
						bResult = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.sysUpdate
					Dim strSQL As String
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.sysNormal
						bResult = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.sysNormal '对象没有变化
					bResult = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		SaveToDB = bResult
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function

	''' <summary>
	''' A negative key after falling back to the current one fails at once with a message and no
	''' database call.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1

		If lKey < 0 Then
			lKey = lMyOutPreItemID
		End If
		Dim bResult As Boolean = False
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		Else
			bResult = False
		End If

		If G_objService.DB_IsConnect() Then
			Dim strSQL As String
			strSQL = "Delete From MyStoreOutPreItem Where MyOutPreItemID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' After a delete this object's fields are also cleared, even when the given key
				' was not the loaded one.
				lObjStatus = SysObjStatusConstants.sysInsert
				bResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			bResult = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		Call ClearData()
		Delete = bResult
		Exit Function
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	''' <summary>
	''' Fills every field but the key from one row; the callers set the key. Returns False and
	''' closes the recordset when no row matches or a read fails.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0

		Dim rjh As Recordset
		Dim strSQL As String
		strSQL = "Select * From MyStoreOutPreItem Where MyOutPreItemID = " & lKey
		rjh = G_objService.DB_ExecSelectSQL(strSQL, False)
		If rjh.EOF Then
			LoadDataFromDB = False
			rjh.Close()
			Exit Function
		End If

		LoadDataFromDB = True

		' Values go through the server's SB_MyVal, SB_MyTrim and DB_MyDate helpers, not straight
		' assignment.
		lMyOutPreMainID = G_objService.SB_MyVal((rjh.Fields("MyOutPreMainID").Value))
		strCargoNo = G_objService.SB_MyTrim((rjh.Fields("CargoNo").Value))
		lPreOutQty = G_objService.SB_MyVal((rjh.Fields("PreOutQty").Value))
		lPreStautsType = G_objService.SB_MyVal((rjh.Fields("PreStautsType").Value))
		strPreCheckPersonNo = G_objService.SB_MyTrim((rjh.Fields("PreCheckPersonNo").Value))
		dtPreCheckDate = G_objService.DB_MyDate((rjh.Fields("PreCheckDate").Value))
		cOutUnitPrice = G_objService.SB_MyVal((rjh.Fields("OutUnitPrice").Value))
		cOutAmountPrice = G_objService.SB_MyVal((rjh.Fields("OutAmountPrice").Value))
		strPreOutNote = G_objService.SB_MyTrim((rjh.Fields("PreOutNote").Value))
		rjh.Close()

		Exit Function
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not rjh Is Nothing AndAlso rjh.State <> ObjectStateEnum.adStateClosed Then rjh.Close()
		LoadDataFromDB = False
	End Function

	''' <summary>
	''' Writes every column back, not just changed ones; text goes through SB_FormatSQLString inside
	''' quotes and the date is sent as a yyyy-MM-dd string.
	''' </summary>
	Private Function GetUpdateSQL() As String
		GetUpdateSQL = "Update MyStoreOutPreItem Set "
		GetUpdateSQL = GetUpdateSQL & "MyOutPreMainID=" & lMyOutPreMainID & ","
		GetUpdateSQL = GetUpdateSQL & "CargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "PreOutQty=" & lPreOutQty & ","
		GetUpdateSQL = GetUpdateSQL & "PreStautsType=" & lPreStautsType & ","
		GetUpdateSQL = GetUpdateSQL & "PreCheckPersonNo='" & G_objService.SB_FormatSQLString(strPreCheckPersonNo) & "',"
		GetUpdateSQL = GetUpdateSQL & "PreCheckDate='" & Format(dtPreCheckDate, "yyyy-MM-dd") & "',"
		GetUpdateSQL = GetUpdateSQL & "OutUnitPrice=" & cOutUnitPrice & ","
		GetUpdateSQL = GetUpdateSQL & "OutAmountPrice=" & cOutAmountPrice & ","
		GetUpdateSQL = GetUpdateSQL & "PreOutNote='" & G_objService.SB_FormatSQLString(strPreOutNote) & "'"
		GetUpdateSQL = GetUpdateSQL & " Where MyOutPreItemID=" & lMyOutPreItemID
	End Function

	''' <summary>
	''' Builds the column list and the value list side by side, so each column name and its value
	''' stay in the same position.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strValues As String
		GetInsertSQL = "Insert Into MyStoreOutPreItem ("

		GetInsertSQL = GetInsertSQL & "MyOutPreMainID,"
		strValues = strValues & lMyOutPreMainID & ","
		GetInsertSQL = GetInsertSQL & "CargoNo,"
		strValues = strValues & "'" & G_objService.SB_FormatSQLString(strCargoNo) & "',"
		GetInsertSQL = GetInsertSQL & "PreOutQty,"
		strValues = strValues & lPreOutQty & ","
		GetInsertSQL = GetInsertSQL & "PreStautsType,"
		strValues = strValues & lPreStautsType & ","
		GetInsertSQL = GetInsertSQL & "PreCheckPersonNo,"
		strValues = strValues & "'" & G_objService.SB_FormatSQLString(strPreCheckPersonNo) & "',"
		GetInsertSQL = GetInsertSQL & "PreCheckDate,"
		strValues = strValues & "'" & Format(dtPreCheckDate, "yyyy-MM-dd") & "',"
		GetInsertSQL = GetInsertSQL & "OutUnitPrice,"
		strValues = strValues & cOutUnitPrice & ","
		GetInsertSQL = GetInsertSQL & "OutAmountPrice,"
		strValues = strValues & cOutAmountPrice & ","
		GetInsertSQL = GetInsertSQL & "PreOutNote"
		strValues = strValues & "'" & G_objService.SB_FormatSQLString(strPreOutNote) & "'"
		GetInsertSQL = GetInsertSQL & ") Values(" & strValues & ")"
	End Function

	''' <summary>
	''' The bCopy argument is not read; every call resets all fields and puts the object in insert
	''' state.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.sysInsert
		lMyOutPreItemID = -1
		lMyOutPreMainID = -1
		strCargoNo = ""
		lPreOutQty = 0
		lPreStautsType = 0
		strPreCheckPersonNo = ""
		' Relies on Option Strict Off to turn the string into a Date.
		dtPreCheckDate = "1900-01-01"
		cOutUnitPrice = 0
		cOutAmountPrice = 0
		strPreOutNote = ""
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only normal moves to update; a new object stays insert so its first save still inserts, and
	''' update stays update.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusConstants.sysInsert
			Case SysObjStatusConstants.sysUpdate
			Case SysObjStatusConstants.sysNormal
				lObjStatus = SysObjStatusConstants.sysUpdate
			Case SysObjStatusConstants.sysDelete
		End Select
	End Sub
	'01
	'根据预出库单生成实际出库单
	Public Function MakeToStoreInItem(ByVal lItemID As Integer, ByVal lStoreOutMainID As Integer) As Boolean
		' Fails early when the item cannot be loaded, so its quantity, cargo number and prices are
		' in the fields WMSOut reads.
		Dim bResult As Boolean

		If Not Me.LoadFromDB(lItemID) Then
			strErrorMsg = "装载lItemID错误!"
			Exit Function
		End If

		'检查库存
		If Me.QtyMaxRest(strCargoNo, "") < lPreOutQty Then
			' Compares the summed remaining stock of the cargo, with no extra condition, against
			' the full pre-out quantity before any out record is written.
			strErrorMsg = strCargoNo + "库存不够!"
			Return False
		End If

		bResult = Me.WMSOut(lStoreOutMainID, lMyOutPreMainID, lPreOutQty, 0, strCargoNo)

		MakeToStoreInItem = bResult
	End Function
	'02
	Public Function QtyMaxRest(ByVal strCargoNo As String, ByVal strAttSQL As String) As Integer ' 最大可用数量
		' Sums received minus sent-out quantity over all stock rows of the cargo; strAttSQL adds
		' any extra condition, and no result row gives 0.
		Dim rjh As Recordset
		Dim strSQL As String
		strSQL = "Select Sum(ItInQty-ItOutQty) from MyStoreInItem Where ItCargoNo='" + G_objService.SB_FormatSQLString(strCargoNo) + "'"
		strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

		rjh = G_objService.DB_ExecSelectSQL(strSQL, False)
		If Not rjh.EOF Then
			QtyMaxRest = G_objService.SB_MyVal(rjh.Fields(0).Value)
		Else
			QtyMaxRest = 0
		End If
		rjh.Close()
	End Function
	'03
	'根据指定的货物编号和先进先出原则从相应的库存记录中出库，并生成相应的出库记录
	Private Function WMSOut(ByVal lOutMainID As Integer, ByVal lPreOutItemID As Integer, ByVal lOutQty As Integer, ByVal lOutRule As Integer, ByVal strCargoNo As String, Optional ByVal strAttSQL As String = "") As Boolean
		' Returns True only when the remaining quantity to send reaches zero or below; an empty
		' cargo number, a quantity of zero or less, or no matching stock returns False.
		Dim i As Integer
		Dim iOutQty As Integer
		Dim iInQty As Integer
		Dim iQty As Integer
		Dim iOuted As Integer

		Dim oOutItem As New MyStoreOutItem
		Dim oInItem As New MyStoreInItem

		Dim rjh As Recordset
		Dim strSQL As String
		Dim strWhere As String
		If lOutQty <= 0 Then
			strErrorMsg = "请指定出仓件数！"
			Exit Function
		End If

		oOutItem.SetService(G_objService)
		oInItem.SetService(G_objService)

		' Only rows with stock left are read, ordered by the receipt's MakingDate so earlier
		' receipts are used first.
		strSQL = "Select MyStoreInItem.MyInItemID,(ItInQty-ItOutQty) AS RestQty" _
				 & " From MyStoreInItem,MyStoreInMain Where MyStoreInItem.MyInMainID=MyStoreInMain.MyInMainID And (ItInQty-ItOutQty)>0" _
				 & " Order By MyStoreInMain.MakingDate"

		If strCargoNo <> "" Then
			strWhere = " And MyStoreInItem.ItCargoNo='" & G_objService.SB_FormatSQLString(strCargoNo) & "'"
		End If
		If strWhere = "" Then
			Exit Function
		End If
		strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL & strWhere)


		iOuted = 0
		rjh = G_objService.DB_ExecSelectSQL(strSQL, False)
		If rjh.EOF Then
			strErrorMsg = "库存中没有找到对应的货物!"
			rjh.Close()
			Exit Function
		End If

		' Each row gives the smaller of its remaining stock and what is still needed: needing 10
		' against rows of 4 then 8, the first row gives 4 and leaves 6 to find, and the second
		' gives 6.
		For i = 1 To rjh.RecordCount
			iQty = G_objService.SB_MyVal((rjh.Fields("RestQty").Value))
			If iQty >= lOutQty Then
				iOutQty = lOutQty
			Else
				iOutQty = iQty
			End If
			If lOutQty > 0 Then

				With oInItem
					'找到一条在库记录
					.ClearData()
					' A stock row that fails to load is skipped and the loop moves on to the next
					' row.
					If .LoadFromDB(CLng(G_objService.SB_MyVal((rjh.Fields("MyInItemID").Value)))) Then
						'3.1生成相应的一条实际出仓记录
						With oOutItem
							.ClearData()
							.ObjStatus = SysObjStatusConstants.sysInsert
							.MyOutQty = iOutQty
							.MyOutMainID = lOutMainID
							.MyInItemID = oInItem.MyInItemID
							.MyInMainID = oInItem.MyInMainID

							.MyOutUnitPrice = cOutUnitPrice
							' The pre-out amount is shared in proportion to quantity: an amount of
							' 100 for 10 items gives a 4-item out record an amount of 40.
							.MyOutAmountPrice = cOutAmountPrice * iOutQty / lPreOutQty


							' Stock is reduced and the remaining need lowered only after the out
							' record is saved; if that save fails, the row is passed over without
							' change.
							If .SaveToDB() Then
								'3.2更新在库记录
								oInItem.ItOutQty += iOutQty
								oInItem.SaveToDB()

								iOuted = iOuted + iOutQty
								lOutQty = lOutQty - iQty
							End If
						End With
					End If
				End With
			Else
				Exit For
			End If

			rjh.MoveNext()
		Next
		rjh.Close()
		' Success means the remaining need has reached zero or below, not that every record saved.
		Return lOutQty <= 0
	End Function
End Class
