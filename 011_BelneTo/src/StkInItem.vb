' Holds one stock-in line (a StkInItem row) in memory, loads it from and writes it to the database
' through the shared G_objService, and tracks edits with an object status so SaveToDB knows
' whether to insert, update or do nothing. Setters that change a value call ChangeObjStatus, which
' turns Saved into Changed. LoadFromDB sets the status to Load, and ClearData resets it to Empty
' with IDs of -1. Each line is linked to a StkFeeItem record, which is saved before the line is
' inserted and deleted together with it. The stock-out methods lower the remaining quantity,
' adjust the parent StkInMain total and write StkOutMain and StkOutItem records. G_objService must
' hold a connected service before any database call.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class StkInItem
	'2级属性
	Dim lObjStatus As SysObjStatusConstants '对象状态
	Dim strErrorMsg As String '错误信息
	''' <summary>
	''' Created with the object and never replaced; ClearData leaves it as it is, so its contents
	''' survive a clear or a failed load.
	''' </summary>
	Dim objFeeItem As New StkFeeItem '费用清单

	'3级属性
	Dim lStkInItemID As Integer
	Dim lStkInMainID As Integer
	Dim lOrderBillID As Integer
	Dim lHBillID As Integer
	Dim lItQuantity As Integer
	Dim cItWeight As Decimal
	Dim cItVolumn As Decimal
	Dim cItNetWt As Decimal
	Dim cItLength As Decimal
	Dim cItHeight As Decimal
	Dim cItWidth As Decimal
	Dim strItCargoNameNo As String
	Dim strItCargoName As String
	Dim strItMark As String
	Dim strItColour As String
	Dim strItMode As String
	Dim strItDesc As String
	Dim strItClass As String
	''' <summary>
	''' Remaining quantity still in stock. SaveToDB sets it equal to ItQuantity when inserting, and
	''' the stock-out methods lower it.
	''' </summary>
	Dim lItElseQty As Integer
	''' <summary>
	''' Key of the linked StkFeeItem row; -1 means none is linked.
	''' </summary>
	Dim lStkFeeItemID As Integer
#Region "初始化"

	''' <summary>
	''' A new object starts with status Empty and IDs of -1. Setters leave Empty unchanged, so a
	''' caller must set ObjStatus to New before SaveToDB will insert.
	''' </summary>
	Sub New()
		SetDefaultNew()
	End Sub
	''' <summary>
	''' Replaces the shared G_objService only when the given service reports a connection; otherwise
	''' the previous service stays and False is returned.
	''' </summary>
	Public Function SetService(ByRef objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			Return True
		Else
			Return False
		End If
	End Function

#End Region

	''' <summary>
	''' Set directly with no side effects; this is how a caller marks a cleared object as New for
	''' insertion.
	''' </summary>
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal vNewValue As SysObjStatusConstants)
			If lObjStatus <> vNewValue Then
				lObjStatus = vNewValue
			End If
		End Set
	End Property

	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property

	Public ReadOnly Property Obj_FeeItem() As StkFeeItem
		Get
			Return objFeeItem
		End Get
	End Property

	''' <summary>
	''' Unlike the other setters, this one does not call ChangeObjStatus, so changing the ID alone
	''' does not mark the object for update. GetUpdateSQL uses this value as its WHERE key.
	''' </summary>
	Public Property StkInItemID() As Integer
		Get
			Return lStkInItemID
		End Get
		Set(ByVal Value As Integer)
			lStkInItemID = Value
		End Set
	End Property

	Public Property StkInMainID() As Integer
		Get
			Return lStkInMainID
		End Get
		Set(ByVal Value As Integer)
			' The comparison stops a repeat assignment of the same value from moving a Saved
			' object to Changed and triggering a needless update.
			If lStkInMainID <> Value Then
				lStkInMainID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property OrderBillID() As Integer
		Get
			Return lOrderBillID
		End Get
		Set(ByVal Value As Integer)
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property HBillID() As Integer
		Get
			Return lHBillID
		End Get
		Set(ByVal Value As Integer)
			If lHBillID <> Value Then
				lHBillID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItQuantity() As Integer
		Get
			Return lItQuantity
		End Get
		Set(ByVal Value As Integer)
			If lItQuantity <> Value Then
				lItQuantity = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItWeight() As Decimal
		Get
			Return cItWeight
		End Get
		Set(ByVal Value As Decimal)
			If cItWeight <> Value Then
				cItWeight = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItVolumn() As Decimal
		Get
			Return cItVolumn
		End Get
		Set(ByVal Value As Decimal)
			If cItVolumn <> Value Then
				cItVolumn = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItNetWt() As Decimal
		Get
			Return cItNetWt
		End Get
		Set(ByVal Value As Decimal)
			If cItNetWt <> Value Then
				cItNetWt = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItLength() As Decimal
		Get
			Return cItLength
		End Get
		Set(ByVal vNewValue As Decimal)
			If cItLength <> vNewValue Then
				cItLength = vNewValue
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItHeight() As Decimal
		Get
			Return cItHeight
		End Get
		Set(ByVal vNewValue As Decimal)
			If cItHeight <> vNewValue Then
				cItHeight = vNewValue
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItWidth() As Decimal
		Get
			Return cItWidth
		End Get
		Set(ByVal vNewValue As Decimal)
			If cItWidth <> vNewValue Then
				cItWidth = vNewValue
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItCargoNameNo() As String
		Get
			Return strItCargoNameNo
		End Get
		Set(ByVal Value As String)
			If strItCargoNameNo <> Value Then
				strItCargoNameNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItCargoName() As String
		Get
			Return strItCargoName
		End Get
		Set(ByVal Value As String)
			If strItCargoName <> Value Then
				strItCargoName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItMark() As String
		Get
			Return strItMark
		End Get
		Set(ByVal Value As String)
			If strItMark <> Value Then
				strItMark = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItColour() As String
		Get
			Return strItColour
		End Get
		Set(ByVal Value As String)
			If strItColour <> Value Then
				strItColour = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItMode() As String
		Get
			Return strItMode
		End Get
		Set(ByVal Value As String)
			If strItMode <> Value Then
				strItMode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItDesc() As String
		Get
			Return strItDesc
		End Get
		Set(ByVal Value As String)
			If strItDesc <> Value Then
				strItDesc = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItClass() As String
		Get
			Return strItClass
		End Get
		Set(ByVal Value As String)
			If strItClass <> Value Then
				strItClass = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ItElseQty() As Integer
		Get
			Return lItElseQty
		End Get
		Set(ByVal Value As Integer)
			If lItElseQty <> Value Then
				lItElseQty = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property StkFeeItemID() As Integer
		Get
			Return lStkFeeItemID
		End Get
		Set(ByVal vNewValue As Integer)
			If lStkFeeItemID <> vNewValue Then
				lStkFeeItemID = vNewValue
				ChangeObjStatus()
			End If
		End Set
	End Property

#Region "数据操作"

	''' <summary>
	''' Loads the row for lKey, or for the current ID when lKey is negative; a key of 0 is not
	''' rejected and is queried like any other. On success the status becomes Load. On any failure
	''' ClearData wipes the fields and sets the status to Empty, and text is appended to
	''' strErrorMsg, which is never reset here.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bSucc As Boolean
		On Error GoTo L1

		If lKey < 0 Then
			lKey = lStkInItemID
		End If
		If lKey < 0 Then
			Return False
		End If

		bSucc = False
		If G_objService.DB_IsConnect() Then
			' LoadDataFromDB returns False without raising an error when no row matches, and this
			' is treated as a failure.
			If LoadDataFromDB(lKey) Then
				lStkInItemID = lKey
				bSucc = True
			Else
				GoTo L1
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		lObjStatus = SysObjStatusConstants.ObjStatusLoad

		Return bSucc

L1:
		ClearData()
		'在此处理错误
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Turns the object into a copy of row lKey that will insert as a new row: the ID becomes -1
	''' and the status New. If the same key is already loaded, the database is skipped. For example,
	''' after LoadFromDB(42), CopyFromDB(42) only sets the ID to -1 and the status to New, so the
	''' next SaveToDB inserts row 42's values under a fresh key.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lStkInItemID
		End If
		If lKey < 0 Then
			Return False
		End If

		If lKey = lStkInItemID And lObjStatus = SysObjStatusConstants.ObjStatusLoad Then
			lStkInItemID = -1
			lObjStatus = SysObjStatusConstants.ObjStatusNew
			Return True
		End If

		If LoadFromDB(lKey) Then
			lStkInItemID = -1
			lObjStatus = SysObjStatusConstants.ObjStatusNew
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Chooses the action from the status. New inserts, Changed updates, and Saved does nothing and
	''' returns True. Any status not matched fails with an error message. Each successful branch
	''' leaves the status Saved.
	''' </summary>
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		Dim bSucc As Boolean

		On Error GoTo L1

		'注意此处与LoadFromDB()的差异
		If G_objService.DB_IsConnect() Then

			Select Case lObjStatus
				Case SysObjStatusConstants.ObjStatusNew
					' A new line starts with all of its quantity still in stock.
					lItElseQty = lItQuantity
					objFeeItem.FeeItemType = 2
					' The fee record is saved first so its ID is in lStkFeeItemID before
					' GetInsertSQL reads it; if that save fails the line is not inserted.
					If objFeeItem.SaveToDB() = True Then
						StkFeeItemID = objFeeItem.FeeItemID
					Else
						strErrorMsg = "保存费用项目错误!"
						GoTo L1
					End If
					strSQL = GetInsertSQL()
					' DB_GetInsertID returns the new row's key; a value of 0 or less is treated as
					' a failed insert.
					lStkInItemID = G_objService.DB_GetInsertID(strSQL)
					If lStkInItemID > 0 Then
						lObjStatus = SysObjStatusConstants.ObjStatusSaved
						SaveToDB = True

						' The follow-up procedure runs only after a successful insert and receives
						' the new key.
						Call ExecProcedure(SysProcedureName.modDailyTaskInItem, SysProcedureStep.ModDailyTaskAddNewData, lStkInItemID, 0, "", "")
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.ObjStatusChanged
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL) Then
						lObjStatus = SysObjStatusConstants.ObjStatusSaved
						SaveToDB = True

						Call ExecProcedure(SysProcedureName.modDailyTaskInItem, SysProcedureStep.ModifyDataAfterSaveToDB, lStkInItemID, 0, "", "")
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L1
					End If
				Case SysObjStatusConstants.ObjStatusSaved
					SaveToDB = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L1
			End Select
			' Reached only after a successful branch, each of which leaves the status Saved. So
			' this re-saves the linked fee record whenever it has an ID, including right after an
			' insert.
			If lObjStatus <> SysObjStatusConstants.ObjStatusNew And objFeeItem.FeeItemID > 0 Then
				If Not objFeeItem.SaveToDB() Then
					strErrorMsg = "保存费用项目错误!"
					GoTo L1
				End If
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' The return value was already set to True by the branch taken.
		Exit Function

L1:
		'ReDo页错误处理
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False

	End Function

	'删除ID对应的数据表的数据
	' lKey 指所要删除的数据项的关键字值（以该值作为条件）
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		Dim bSucc As Boolean

		On Error GoTo L1

		' A negative key falls back to the current ID; if that is also negative (-1 after
		' ClearData), the call is rejected with a message.
		If lKey < 0 Then
			lKey = lStkInItemID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		bSucc = False
		If G_objService.DB_IsConnect() Then
			' Two statements are sent as one batch separated by CR LF. The fee delete finds its
			' row by joining through StkInItem, so it has to run before the line row is removed.
			strSQL = "Delete StkFeeItem From StkFeeItem,StkInItem Where StkInItem.StkFeeItemID=StkFeeItem.FeeItemID And (StkInItemID= " & lKey & ")" & vbCr & vbLf
			strSQL = strSQL + "Delete From StkInItem Where StkInItemID= " & lKey

			' The delete procedure step runs before the rows are removed, whether or not the
			' deletion then succeeds.
			Call ExecProcedure(SysProcedureName.modDailyTaskInItem, SysProcedureStep.DeleteItems, lKey, 0, "", "")
			If G_objService.DB_ExecUpdateSQL(strSQL) Then
				lObjStatus = SysObjStatusConstants.ObjStatusEmpty
				bSucc = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			bSucc = True

		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		'设置缺省对象
		ClearData()

		Return bSucc
L1:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

#End Region

#Region "私有操作"


	'如下是为了分层,所做的从表中读取数据
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim rs As Recordset
		Dim strSQL As String

		On Error GoTo L0

		' Reads the single row for lKey into the fields. When no row matches, it returns False and
		' leaves every field as it was.
		strSQL = "Select * From StkInItem Where StkInItemID = " & lKey

		rs = G_objService.DB_ExecSelectSQL(strSQL)
		If rs.EOF Then
			LoadDataFromDB = False
			Exit Function
		Else
			LoadDataFromDB = True
		End If


		lStkInMainID = G_objService.SB_MyVal(rs.Fields("StkInMainID").Value)
		lOrderBillID = G_objService.SB_MyVal(rs.Fields("OrderBillID").Value)
		lHBillID = G_objService.SB_MyVal(rs.Fields("HBillID").Value)
		lItQuantity = G_objService.SB_MyVal(rs.Fields("ItQuantity").Value)
		cItWeight = G_objService.SB_MyVal(rs.Fields("ItWeight").Value)
		cItVolumn = G_objService.SB_MyVal(rs.Fields("ItVolumn").Value)
		cItNetWt = G_objService.SB_MyVal(rs.Fields("ItNetWt").Value)
		cItLength = G_objService.SB_MyVal(rs.Fields("ItLength").Value)
		cItHeight = G_objService.SB_MyVal(rs.Fields("ItHeight").Value)
		cItWidth = G_objService.SB_MyVal(rs.Fields("ItWidth").Value)
		strItCargoNameNo = G_objService.SB_MyTrim(rs.Fields("ItCargoNameNo").Value)
		strItCargoName = G_objService.SB_MyTrim(rs.Fields("ItCargoName").Value)
		strItMark = G_objService.SB_MyTrim(rs.Fields("ItMark").Value)
		strItColour = G_objService.SB_MyTrim(rs.Fields("ItColour").Value)
		strItMode = G_objService.SB_MyTrim(rs.Fields("ItMode").Value)
		strItDesc = G_objService.SB_MyTrim(rs.Fields("ItDesc").Value)
		strItClass = G_objService.SB_MyTrim(rs.Fields("ItClass").Value)
		lItElseQty = G_objService.SB_MyVal(rs.Fields("ItElseQty").Value)
		lStkFeeItemID = G_objService.SB_MyVal(rs.Fields("StkFeeItemID").Value)
		' The fee record is loaded only when a key is linked, and the result of that load does not
		' change this method's result.
		If lStkFeeItemID > 0 Then
			objFeeItem.LoadFromDB(lStkFeeItemID)
		End If
		Exit Function
L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
	End Function

	''' <summary>
	''' Builds an UPDATE for every column, keyed on lStkInItemID, so the object must hold the row's
	''' real ID. Numbers are concatenated as text, and strings pass through SB_FormatSQLString
	''' inside single quotes.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		strSQL = "Update StkInItem Set "
		strSQL = strSQL & "StkInMainID=" & lStkInMainID & ","
		strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
		strSQL = strSQL & "HBillID=" & lHBillID & ","
		strSQL = strSQL & "ItQuantity=" & lItQuantity & ","
		strSQL = strSQL & "ItWeight=" & cItWeight & ","
		strSQL = strSQL & "ItVolumn=" & cItVolumn & ","
		strSQL = strSQL & "ItNetWt=" & cItNetWt & ","
		strSQL = strSQL & "ItLength=" & cItLength & ","
		strSQL = strSQL & "ItHeight=" & cItHeight & ","
		strSQL = strSQL & "ItWidth=" & cItWidth & ","
		strSQL = strSQL & "ItCargoNameNo='" & G_objService.SB_FormatSQLString(strItCargoNameNo) & "',"
		strSQL = strSQL & "ItCargoName='" & G_objService.SB_FormatSQLString(strItCargoName) & "',"
		strSQL = strSQL & "ItMark='" & G_objService.SB_FormatSQLString(strItMark) & "',"
		strSQL = strSQL & "ItColour='" & G_objService.SB_FormatSQLString(strItColour) & "',"
		strSQL = strSQL & "ItMode='" & G_objService.SB_FormatSQLString(strItMode) & "',"
		strSQL = strSQL & "ItDesc='" & G_objService.SB_FormatSQLString(strItDesc) & "',"
		strSQL = strSQL & "ItClass='" & G_objService.SB_FormatSQLString(strItClass) & "',"
		strSQL = strSQL & "ItElseQty=" & lItElseQty & ","
		strSQL = strSQL & "StkFeeItemID=" & lStkFeeItemID & ""
		strSQL = strSQL & " Where StkInItemID=" & lStkInItemID

		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' The column list and the value list must stay in the same order. lStkFeeItemID is read here,
	''' after SaveToDB has set it from the fee record.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into StkInItem ("
		strSQL = strSQL & "StkInMainID,"
		strSQL = strSQL & "OrderBillID,"
		strSQL = strSQL & "HBillID,"
		strSQL = strSQL & "ItQuantity,"
		strSQL = strSQL & "ItWeight,"
		strSQL = strSQL & "ItVolumn,"
		strSQL = strSQL & "ItNetWt,"
		strSQL = strSQL & "ItLength,"
		strSQL = strSQL & "ItHeight,"
		strSQL = strSQL & "ItWidth,"
		strSQL = strSQL & "ItCargoNameNo,"
		strSQL = strSQL & "ItCargoName,"
		strSQL = strSQL & "ItMark,"
		strSQL = strSQL & "ItColour,"
		strSQL = strSQL & "ItMode,"
		strSQL = strSQL & "ItDesc,"
		strSQL = strSQL & "ItClass,"
		strSQL = strSQL & "ItElseQty,"
		strSQL = strSQL & "StkFeeItemID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "" & lStkInMainID & ","
		strSQL = strSQL & "" & lOrderBillID & ","
		strSQL = strSQL & "" & lHBillID & ","
		strSQL = strSQL & "" & lItQuantity & ","
		strSQL = strSQL & "" & cItWeight & ","
		strSQL = strSQL & "" & cItVolumn & ","
		strSQL = strSQL & "" & cItNetWt & ","
		strSQL = strSQL & "" & cItLength & ","
		strSQL = strSQL & "" & cItHeight & ","
		strSQL = strSQL & "" & cItWidth & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItCargoNameNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItCargoName) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItMark) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItColour) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItMode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItDesc) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strItClass) & "',"
		strSQL = strSQL & "" & lItElseQty & ","
		strSQL = strSQL & "" & lStkFeeItemID & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets every column field to its unset value: IDs to -1, which the negative-key checks
	''' elsewhere treat as no key; quantities and measures to 0; and text to empty. The error
	''' message and the fee object are not touched.
	''' </summary>
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		lObjStatus = SysObjStatusConstants.ObjStatusEmpty
		lStkInItemID = -1
		lStkInMainID = -1
		lOrderBillID = -1
		lHBillID = -1
		lItQuantity = 0
		cItWeight = 0
		cItVolumn = 0
		cItNetWt = 0
		cItLength = 0
		cItHeight = 0
		cItWidth = 0
		strItCargoNameNo = ""
		strItCargoName = ""
		strItMark = ""
		strItColour = ""
		strItMode = ""
		strItDesc = ""
		strItClass = ""
		lItElseQty = 0
		lStkFeeItemID = -1
	End Sub


	Private Sub SetDefaultNew()
		ClearData()
	End Sub

	''' <summary>
	''' Only Saved moves to Changed. Every other status, including New and Empty, stays as it is, so
	''' edits to a new object still insert and edits to an empty one do not enable saving.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysObjStatusConstants.ObjStatusEmpty
			Case SysObjStatusConstants.ObjStatusChanged
			Case SysObjStatusConstants.ObjStatusSaved
				lObjStatus = SysObjStatusConstants.ObjStatusChanged
			Case SysObjStatusConstants.ObjStatusDeleted
		End Select
	End Sub

#End Region

#Region "特殊数据处理"
	'部分出仓操作
	Public Function OutStockPart(ByVal lItemID As Integer, ByVal lOutQty As Integer, ByVal lConBillID As Integer, Optional ByVal lOutType As Integer = 0) As Boolean
		Dim oOut As StkOutMain
		Dim oOutItem As StkOutItem
		Dim strSQL As String
		Dim bSucc As Boolean

		' When lItemID is below 1 the current ID is used. The line is then reloaded from the
		' database, so unsaved edits to this object are discarded.
		If lItemID < 1 Then lItemID = lStkInItemID


		If lItemID < 1 Then
			strErrorMsg = "ID号错误!"
			Return False
		End If

		If Not LoadFromDB(lItemID) Then
			strErrorMsg = "LoadFromDB错误!"
			Return False
		End If

		' Only the upper bound is checked. For example, with 10 remaining and lOutQty 3, ItElseQty
		' becomes 7 and the parent StkInMain's StkElseQty drops by 3.
		If lItElseQty < lOutQty Then
			strErrorMsg = "出仓件数不能大于剩余件数!"
			Return False
		End If

		' start
		oOut = New StkOutMain
		oOutItem = New StkOutItem

		' Going through the property rather than the field runs ChangeObjStatus before SaveToDB
		' reads the status.
		ItElseQty = lItElseQty - lOutQty
		bSucc = False
		If SaveToDB() Then
			If lStkInMainID > 0 Then
				' The parent total is adjusted only when the line has a parent, and the result of
				' that update is not checked.
				strSQL = "Update StkInMain Set StkElseQty=StkElseQty-" & lOutQty & " Where StkInMainID=" & lStkInMainID
				G_objService.DB_ExecUpdateSQL(strSQL)
			End If
			oOut.HBillID = lHBillID
			oOut.OrderBillID = lOrderBillID
			oOut.StkInMainID = lStkInMainID
			oOut.ConBillID = lConBillID
			oOut.StkOutQuantity = lOutQty
			' The totals scale per-piece values by the quantity. Volume is computed from the
			' dimensions rather than from ItVolumn; for example, 3 pieces of 2 x 1.5 x 1 give a
			' volume of 9.
			oOut.StkOutNetWeight = lOutQty * cItNetWt
			oOut.StkOutVolumn = lOutQty * cItLength * cItWidth * cItHeight
			oOut.StkOutWeight = lOutQty * cItWeight
			oOut.StkOutType = lOutType
			oOut.StkOutPersonNo = G_objService.LG_GetParaStr(SysParameter.SysParaUserNo)
			oOut.StkOutDate = Today
			oOut.StkOutTime = Format(Now, "HH:mm")
			If oOut.SaveToDB() Then
				oOutItem.HBillID = lHBillID
				oOutItem.ItNetWt = lOutQty * cItNetWt
				oOutItem.ItQuantity = lOutQty
				oOutItem.ItVolumn = lOutQty * cItLength * cItWidth * cItHeight
				oOutItem.ItWeight = lOutQty * cItWeight
				oOutItem.OrderBillID = lOrderBillID
				oOutItem.StkInItemID = lStkInItemID
				oOutItem.StkInMainID = lStkInMainID
				' The out line points to the header through the key the header received on save,
				' so it is written only after the header saves.
				oOutItem.StkOutMainID = oOut.StkOutMainID
				oOutItem.SaveToDB()
			End If
			' True reflects only that this line was saved; the header and out-line saves are not
			' checked.
			bSucc = True
		End If

		Return bSucc
	End Function

	'分仓出仓
	'strItemIDs = 1001,1002,1003,.......
	Public Function OutStockWhole(ByVal strItemIDs As String, ByVal lConBillID As Integer, Optional ByVal lOutType As Integer = 0) As Boolean
		Dim lItemCnt As Integer
		Dim i As Integer
		Dim j As Integer
		Dim lQty As Integer
		Dim lItemID As Integer
		Dim clsStkOutMain As StkOutMain
		Dim strSQL As String
		Dim bSucc As Boolean

		' One shared header collects the totals from every item. It is saved once after the loop,
		' so its key is not yet known while the out lines are being written.
		clsStkOutMain = New StkOutMain
		clsStkOutMain.SetService(G_objService)

		lItemCnt = G_objService.SB_SeperateGetCount(strItemIDs, ",")

		For i = 1 To lItemCnt
			' Each comma-separated entry is converted with Val. An entry that is not a number
			' gives 0, which OutStockWholeItem rejects by returning 0.
			lItemID = Val(G_objService.SB_SeperateGetItem(strItemIDs, i, ","))
			j = OutStockWholeItem(lItemID, lConBillID, clsStkOutMain)
			If j > 0 Then
				' %1% stands in for the header key, which exists only after the header is saved.
				' The statement matches by StkInItemID. For example, for "1001,1002" where 1001
				' has 5 remaining and 1002 has none, only one statement is queued and lQty is 5.
				strSQL = strSQL & "Update StkOutItem Set StkOutMainID=%1% Where StkInItemID=" & lItemID & vbCr & vbLf
				lQty = lQty + j
			End If
		Next i

		bSucc = False
		' Nothing is saved when no item had stock left, and the method then returns False.
		If lQty > 0 Then
			clsStkOutMain.ConBillID = lConBillID
			clsStkOutMain.StkOutType = lOutType
			clsStkOutMain.StkOutPersonNo = G_objService.LG_GetParaStr(SysParameter.SysParaUserNo)
			clsStkOutMain.StkOutDate = Today
			clsStkOutMain.StkOutTime = Format(Now, "HH:mm")
			If clsStkOutMain.SaveToDB() Then
				If strSQL <> "" Then
					' Replace starts at position 1 and replaces every %1%, so all queued
					' statements receive the same header key.
					strSQL = Replace(strSQL, "%1%", Trim(clsStkOutMain.StkOutMainID), 1)
					G_objService.DB_ExecUpdateSQL(strSQL)
				End If
			End If
			' True once some quantity was taken out, even if the header save fails.
			bSucc = True
		End If

		Return bSucc
	End Function

	'分仓库存出仓
	'返回 Stk Quantity >0
	Private Function OutStockWholeItem(ByVal lItemID As Integer, ByVal lConBillID As Integer, ByRef oOut As StkOutMain) As Integer
		Dim oItem As StkInItem
		Dim oOutItem As StkOutItem
		Dim strSQL As String
		Dim OutQty As Integer

		' Works on a separate StkInItem instance, so this object's own fields are untouched; only
		' this object's strErrorMsg records a rejection. Returns the quantity taken out, or 0 when
		' the key is below 1, the row is missing or nothing remains.
		oItem = New StkInItem
		oItem.SetService(G_objService)
		If lItemID < 1 Then
			strErrorMsg = "ID号错误!"
			Return 0
		End If
		'新建一个StkInItem model，用来查询根据输入的ID获取到的表StkInItem表的一条记录
		If Not oItem.LoadFromDB(lItemID) Then
			strErrorMsg = "LoadFromDB错误!"
			Return 0
		End If

		If oItem.ItElseQty <= 0 Then
			strErrorMsg = "已经全部出仓!"
			Return 0
		End If
		oOutItem = New StkOutItem

		'查询出的在仓内的商品数量
		OutQty = oItem.ItElseQty
		'出库后在仓内的商品数量设置为0
		oItem.ItElseQty = 0
		If oItem.SaveToDB Then
			If oItem.StkInMainID > 0 Then
				strSQL = "Update StkInMain Set StkElseQty=StkElseQty-" & OutQty & " Where StkInMainID=" & oItem.StkInMainID
				G_objService.DB_ExecUpdateSQL(strSQL)
			End If
			oOutItem.HBillID = oItem.HBillID
			oOutItem.OrderBillID = oItem.OrderBillID
			oOutItem.StkInItemID = oItem.StkInItemID
			oOutItem.StkInMainID = oItem.StkInMainID
			oOutItem.ItQuantity = OutQty
			oOutItem.ItNetWt = OutQty * oItem.ItNetWt
			oOutItem.ItVolumn = OutQty * oItem.ItLength * oItem.ItWidth * oItem.ItHeight
			oOutItem.ItWeight = OutQty * oItem.ItWeight
			' The out line is saved without a header key; OutStockWhole fills in StkOutMainID
			' afterwards.
			If oOutItem.SaveToDB Then
				' Totals are only added onto oOut here, and the caller saves it. HBillID,
				' OrderBillID and StkInMainID are overwritten for each item, so the header keeps
				' those of the last item whose out line saved.
				oOut.HBillID = oOutItem.HBillID
				oOut.OrderBillID = oOutItem.OrderBillID
				oOut.StkInMainID = oItem.StkInMainID
				oOut.StkOutQuantity += oOutItem.ItQuantity
				oOut.StkOutNetWeight = oOut.StkOutNetWeight + oOutItem.ItNetWt
				oOut.StkOutVolumn = oOut.StkOutVolumn + oOutItem.ItVolumn
				oOut.StkOutWeight = oOut.StkOutWeight + oOutItem.ItWeight
			End If
		End If
		' OutQty is returned once the checks above pass, whether or not the saves succeeded.
		Return OutQty
	End Function
#End Region

End Class
