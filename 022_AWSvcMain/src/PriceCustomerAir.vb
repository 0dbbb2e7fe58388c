Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' Each instance mirrors one PriCustomerAir row and tracks its state in lObjStatus. New rows are
''' inserted by SaveToDB, Change rows are updated, and Load rows are left alone. Typical use is New,
''' then SetService with a connected server, then either set properties and SaveToDB, or LoadFromDB
''' or CopyFromDB first. Every database method goes through the inherited G_objService, so
''' SetService must succeed before any of them is called.
''' </summary>
Public Class PriceCustomerAir
	Inherits CalvoBex.SysBaseCargo

	'数据对象
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants 'Local copy
	''' <summary>
	''' Text of the last failure. The methods append to it rather than replace it, so it can still
	''' hold messages from several earlier failed calls.
	''' </summary>
	Private strErrorMsg As String
	''' <summary>
	''' Row key, where -1 means no row yet. LoadFromDB and a successful insert in SaveToDB set it;
	''' ClearData and the reload path of CopyFromDB reset it to -1.
	''' </summary>
	Private lPriCustAirID As Integer
	Private lPriceID As Integer
	Private lPriCustomerID As Integer
	Private strLoadingPortNo As String
	Private strDeliveryPortNo As String
	Private strCarrierNo As String
	Private strVoyageNote As String
	Private strPriCustAirNote As String
	''' <summary>
	''' The eight weight-bracket amounts are read, written and cleared together. LoadDataFromDB,
	''' GetUpdateSQL, GetInsertSQL, ClearData and ImportFromPrice each list all of them, so a column
	''' added or renamed must be changed in every one.
	''' </summary>
	Private cWeiMinCount As Decimal
	Private cWeiLess45Count As Decimal
	Private cWeiLess100Count As Decimal
	Private cWeiLess300Count As Decimal
	Private cWeiLess500Count As Decimal
	Private cWeiLess1000Count As Decimal
	Private cWeiLess2000Count As Decimal
	Private cWeiMore2000Count As Decimal

	Private Sub Class_Initialize_Renamed()
		Call SetDefaultNew()
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
	End Sub

	''' <summary>
	''' Stores the server only when it reports a live connection. Otherwise the previous
	''' G_objService is kept and False is returned.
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
			' Lets a caller force a state directly, bypassing ChangeObjStatus. For example,
			' setting Load makes SaveToDB skip the write.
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

	Public Property PriCustAirID() As Integer
		Get
			PriCustAirID = lPriCustAirID
		End Get
		Set(ByVal Value As Integer)
			' The key setter does not call ChangeObjStatus, so pointing a loaded object at another
			' ID leaves it in Load and SaveToDB writes nothing. In Change it makes the Update
			' target the new ID.
			lPriCustAirID = Value
		End Set
	End Property

	Public Property PriceID() As Integer
		Get
			PriceID = lPriceID
		End Get
		Set(ByVal Value As Integer)
			' Only a real change of value calls ChangeObjStatus. Every setter below follows this
			' pattern, so assigning an unchanged value to a loaded object keeps it in Load and no
			' Update is issued.
			If lPriceID <> Value Then
				lPriceID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PriCustomerID() As Integer
		Get
			PriCustomerID = lPriCustomerID
		End Get
		Set(ByVal Value As Integer)
			If lPriCustomerID <> Value Then
				lPriCustomerID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LoadingPortNo() As String
		Get
			LoadingPortNo = strLoadingPortNo
		End Get
		Set(ByVal Value As String)
			If strLoadingPortNo <> Value Then
				strLoadingPortNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property DeliveryPortNo() As String
		Get
			DeliveryPortNo = strDeliveryPortNo
		End Get
		Set(ByVal Value As String)
			If strDeliveryPortNo <> Value Then
				strDeliveryPortNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CarrierNo() As String
		Get
			CarrierNo = strCarrierNo
		End Get
		Set(ByVal Value As String)
			If strCarrierNo <> Value Then
				strCarrierNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property VoyageNote() As String
		Get
			VoyageNote = strVoyageNote
		End Get
		Set(ByVal Value As String)
			If strVoyageNote <> Value Then
				strVoyageNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PriCustAirNote() As String
		Get
			PriCustAirNote = strPriCustAirNote
		End Get
		Set(ByVal Value As String)
			If strPriCustAirNote <> Value Then
				strPriCustAirNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiMinCount() As Decimal
		Get
			WeiMinCount = cWeiMinCount
		End Get
		Set(ByVal Value As Decimal)
			If cWeiMinCount <> Value Then
				cWeiMinCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess45Count() As Decimal
		Get
			WeiLess45Count = cWeiLess45Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess45Count <> Value Then
				cWeiLess45Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess100Count() As Decimal
		Get
			WeiLess100Count = cWeiLess100Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess100Count <> Value Then
				cWeiLess100Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess300Count() As Decimal
		Get
			WeiLess300Count = cWeiLess300Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess300Count <> Value Then
				cWeiLess300Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess500Count() As Decimal
		Get
			WeiLess500Count = cWeiLess500Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess500Count <> Value Then
				cWeiLess500Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess1000Count() As Decimal
		Get
			WeiLess1000Count = cWeiLess1000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess1000Count <> Value Then
				cWeiLess1000Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiLess2000Count() As Decimal
		Get
			WeiLess2000Count = cWeiLess2000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiLess2000Count <> Value Then
				cWeiLess2000Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property WeiMore2000Count() As Decimal
		Get
			WeiMore2000Count = cWeiMore2000Count
		End Get
		Set(ByVal Value As Decimal)
			If cWeiMore2000Count <> Value Then
				cWeiMore2000Count = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property

	'------------------------------------------------
	'对象方法
	'------------------------------------------------

	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo ErrorHand

		' A negative argument means "use the current key". If that is also negative (a fresh or
		' cleared object has -1), the call returns False with no message and leaves the data
		' untouched.
		If lKey < 0 Then
			lKey = lPriCustAirID
		End If
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If

		LoadFromDB = False
		If G_objService.DB_IsConnect() Then
			' A missing row makes LoadDataFromDB return False without a runtime error. The jump
			' then lands in ErrorHand with only whatever text strErrorMsg already holds.
			If Not LoadDataFromDB(lKey) Then
				GoTo ErrorHand
			End If
			' The key is taken from the argument, not from the row, because LoadDataFromDB never
			' reads the ID column.
			lPriCustAirID = lKey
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
		' Any failure wipes the object back to a new, empty state with key -1, even if it held a
		' loaded row before the call.
		ClearData()
		Exit Function
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then
			lKey = lPriCustAirID
		End If
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lPriCustAirID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoad Then
			lPriCustAirID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
			CopyFromDB = True
		Else
			If LoadFromDB(lKey) Then
				' After a fresh load the key is reset to -1, so the object refers to no row until
				' the insert assigns one.
				lPriCustAirID = -1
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

		' The status chooses the statement. New inserts, Change updates by lPriCustAirID, Load
		' means nothing changed and reports success, and any other state such as Void is rejected.
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
				strSQL = GetInsertSQL()
				' DB_GetInsertID returns the new row's key. A result of 0 or below counts as a
				' failed insert; that value stays in lPriCustAirID and the status stays New, so a
				' retry inserts again.
				lPriCustAirID = G_objService.DB_GetInsertID(strSQL, False)
				If lPriCustAirID > 0 Then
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

		' Falls back to the current key, so Delete() removes the object's own row. With key -1 it
		' stops with a message and runs no delete.
		If lKey < 0 Then
			lKey = lPriCustAirID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If

		Delete = False

		If G_objService.DB_IsConnect() Then
			strSQL = "Delete From PriCustomerAir Where PriCustAirID= " & lKey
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

		' ClearData runs after every successful delete, including when lKey named some other row.
		' This object then loses its own data even if its row was not the one removed.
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

		' The key is an Integer, so concatenating it into the statement yields a plain number.
		strSQL = "Select * From PriCustomerAir Where PriCustAirID = " & lKey
		rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
		With rsTmp
			' When no row matches, False is returned and no field is touched. The object keeps its
			' previous values until the caller's error path clears them.
			If .EOF Then
				LoadDataFromDB = False
				.Close()
				Exit Function
			Else
				LoadDataFromDB = True
			End If
			lPriceID = G_objService.SB_MyVal(.Fields("PriceID").Value)
			lPriCustomerID = G_objService.SB_MyVal(.Fields("PriCustomerID").Value)
			strLoadingPortNo = G_objService.SB_MyTrim(.Fields("LoadingPortNo").Value)
			strDeliveryPortNo = G_objService.SB_MyTrim(.Fields("DeliveryPortNo").Value)
			strCarrierNo = G_objService.SB_MyTrim(.Fields("CarrierNo").Value)
			strVoyageNote = G_objService.SB_MyTrim(.Fields("VoyageNote").Value)
			strPriCustAirNote = G_objService.SB_MyTrim(.Fields("PriCustAirNote").Value)
			cWeiMinCount = G_objService.SB_MyVal(.Fields("WeiMinCount").Value)
			cWeiLess45Count = G_objService.SB_MyVal(.Fields("WeiLess45Count").Value)
			cWeiLess100Count = G_objService.SB_MyVal(.Fields("WeiLess100Count").Value)
			cWeiLess300Count = G_objService.SB_MyVal(.Fields("WeiLess300Count").Value)
			cWeiLess500Count = G_objService.SB_MyVal(.Fields("WeiLess500Count").Value)
			cWeiLess1000Count = G_objService.SB_MyVal(.Fields("WeiLess1000Count").Value)
			cWeiLess2000Count = G_objService.SB_MyVal(.Fields("WeiLess2000Count").Value)
			cWeiMore2000Count = G_objService.SB_MyVal(.Fields("WeiMore2000Count").Value)
			.Close()
		End With
		Exit Function

ErrorHand:
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		If Not rsTmp Is Nothing Then
			If (rsTmp.State And ObjectStateEnum.adStateOpen) <> 0 Then rsTmp.Close()
		End If
		Exit Function
	End Function

	''' <summary>
	''' Writes every column, not only the changed ones, and targets the row by lPriCustAirID.
	''' Strings pass through SB_FormatSQLString and are quoted; numbers are concatenated unquoted.
	''' Example: PriceID 3, CarrierNo X1 and key 15 give "Update PriCustomerAir Set
	''' PriceID=3,...,CarrierNo='X1',... Where PriCustAirID=15".
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		strSQL = "Update PriCustomerAir Set "
		strSQL = strSQL & "PriceID=" & lPriceID & ","
		strSQL = strSQL & "PriCustomerID=" & lPriCustomerID & ","
		strSQL = strSQL & "LoadingPortNo='" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strSQL = strSQL & "DeliveryPortNo='" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
		strSQL = strSQL & "VoyageNote='" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
		strSQL = strSQL & "PriCustAirNote='" & G_objService.SB_FormatSQLString(strPriCustAirNote) & "',"
		strSQL = strSQL & "WeiMinCount=" & cWeiMinCount & ","
		strSQL = strSQL & "WeiLess45Count=" & cWeiLess45Count & ","
		strSQL = strSQL & "WeiLess100Count=" & cWeiLess100Count & ","
		strSQL = strSQL & "WeiLess300Count=" & cWeiLess300Count & ","
		strSQL = strSQL & "WeiLess500Count=" & cWeiLess500Count & ","
		strSQL = strSQL & "WeiLess1000Count=" & cWeiLess1000Count & ","
		strSQL = strSQL & "WeiLess2000Count=" & cWeiLess2000Count & ","
		strSQL = strSQL & "WeiMore2000Count=" & cWeiMore2000Count & ""
		strSQL = strSQL & " Where PriCustAirID=" & lPriCustAirID
		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' The column list and the value list are built in the same order, so a new column must go at
	''' the matching position in both halves. The key column is omitted because DB_GetInsertID
	''' reports the key after the insert.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		strSQL = "Insert Into PriCustomerAir ("
		strSQL = strSQL & "PriceID,"
		strSQL = strSQL & "PriCustomerID,"
		strSQL = strSQL & "LoadingPortNo,"
		strSQL = strSQL & "DeliveryPortNo,"
		strSQL = strSQL & "CarrierNo,"
		strSQL = strSQL & "VoyageNote,"
		strSQL = strSQL & "PriCustAirNote,"
		strSQL = strSQL & "WeiMinCount,"
		strSQL = strSQL & "WeiLess45Count,"
		strSQL = strSQL & "WeiLess100Count,"
		strSQL = strSQL & "WeiLess300Count,"
		strSQL = strSQL & "WeiLess500Count,"
		strSQL = strSQL & "WeiLess1000Count,"
		strSQL = strSQL & "WeiLess2000Count,"
		strSQL = strSQL & "WeiMore2000Count"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lPriceID & ","
		strSQL = strSQL & lPriCustomerID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriCustAirNote) & "',"
		strSQL = strSQL & cWeiMinCount & ","
		strSQL = strSQL & cWeiLess45Count & ","
		strSQL = strSQL & cWeiLess100Count & ","
		strSQL = strSQL & cWeiLess300Count & ","
		strSQL = strSQL & cWeiLess500Count & ","
		strSQL = strSQL & cWeiLess1000Count & ","
		strSQL = strSQL & cWeiLess2000Count & ","
		strSQL = strSQL & cWeiMore2000Count & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Resets every field to its empty default: keys -1, texts empty, amounts 0 and status New.
	''' Through SetDefaultNew this is also the state every new instance starts in.
	''' </summary>
	Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew

		lPriCustAirID = -1
		lPriceID = -1
		lPriCustomerID = -1
		strLoadingPortNo = ""
		strDeliveryPortNo = ""
		strCarrierNo = ""
		strVoyageNote = ""
		strPriCustAirNote = ""
		cWeiMinCount = 0
		cWeiLess45Count = 0
		cWeiLess100Count = 0
		cWeiLess300Count = 0
		cWeiLess500Count = 0
		cWeiLess1000Count = 0
		cWeiLess2000Count = 0
		cWeiMore2000Count = 0
	End Sub

	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only Load moves to Change. New stays New so the pending insert still happens, Change stays
	''' as it is, and Void is not affected by edits.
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

	''' <summary>
	''' Fills this object from a port price entry and saves it at once as a new row. The object must
	''' be in New state, so a loaded row cannot be overwritten this way.
	''' </summary>
	Public Function ImportFromPrice(ByVal PriPortID As Integer) As Boolean
		Dim objPriceMain As New PriceMain
		Dim objPriceAir As New PriceAir
		Dim objPricePort As New PricePort

		ImportFromPrice = False
		' The helper objects use the same server as this one.
		objPriceMain.SetService(G_objService)
		objPriceAir.SetService(G_objService)
		objPricePort.SetService(G_objService)

		If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew Then
			strErrorMsg = "当前状态必须为新增!"
			Exit Function
		End If
		' The chain runs from the port entry's PriceID to that price's PriAirID, which supplies
		' the bracket amounts. Every load must succeed for the import to go ahead. If one
		' fails, False is returned and this object's strErrorMsg is left unchanged.
		If objPricePort.LoadFromDB(PriPortID) = True Then
			If Not objPriceMain.LoadFromDB(objPricePort.PriceID) Then Exit Function
			If Not objPriceAir.LoadFromDB(objPriceMain.PriAirID) Then Exit Function

			' Fields are written directly, bypassing the setters; the status is already New, so
			' nothing needs marking. PriCustomerID, VoyageNote and PriCustAirNote keep whatever
			' the object already holds. PriCustomerID must therefore be set before the call, or -1
			' is saved.
			lPriceID = objPriceMain.PriceID
			strLoadingPortNo = objPriceMain.LoadingPortNo
			strCarrierNo = objPriceMain.CarrierNo
			strDeliveryPortNo = objPricePort.DeliveryPortNo
			cWeiMinCount = objPriceAir.WeiMinCount
			cWeiLess45Count = objPriceAir.WeiLess45Count
			cWeiLess100Count = objPriceAir.WeiLess100Count
			cWeiLess300Count = objPriceAir.WeiLess300Count
			cWeiLess500Count = objPriceAir.WeiLess500Count
			cWeiLess1000Count = objPriceAir.WeiLess1000Count
			cWeiLess2000Count = objPriceAir.WeiLess2000Count
			cWeiMore2000Count = objPriceAir.WeiMore2000Count

			' Returns the result of the insert. On success the object is in Load with its new key.
			ImportFromPrice = SaveToDB()
		End If
	End Function


End Class
