' Keeps one TsMatCustomer row in memory and moves it to and from the database through the
' G_objService connection. Every property setter that really changes a value calls
' ChangeObjStatus, and lObjStatus then decides what SaveToDB does: UnReady inserts a row and takes
' the new ID, Changed updates the row, and Ready does nothing. LoadFromDB fills the fields through
' LoadDataFromDB. CopyFromDB and Delete reuse that path and the ID field. SetService must succeed
' before any database call, because each of those calls goes through G_objService.
Option Strict
Public Class TsMatCustomer 
Inherits CalvoBex.SysBaseCargo

	''' <summary>
	''' The save state. UnReady means no row yet, Ready means the fields match the row, and Changed
	''' means an update is pending.
	''' </summary>
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

	Private strErrorMsg As String
	''' <summary>
	''' Holds -1 when no row is attached. The load, copy and delete methods fall back to this value
	''' when no key is passed.
	''' </summary>
	Private lTsMatCustomerID As Integer
	Private strMaterialNo As String
	Private strCargoStyleNo As String
	Private strCargoCodeNo As String
	Private strCustomerNo As String
	Private strBarCode As String
	''' <summary>
	''' Paired with cAlertMin. Both are read and written as plain decimals, and this class places no
	''' rule on their order.
	''' </summary>
	Private cAlterMax As Decimal
	Private cAlertMin As Decimal
	Private strNote As String
	Private lValidFlag As Integer
	Private dtMakingDate As Date
	Private strMakingPersonNo As String
	Private dtLatestDate As Date
	Private strLatestPersonNo As String

	Public Sub New()
		SetDefaultNew()
	End Sub


	''' <summary>
	''' The service is stored only when it reports a live connection. On False, whatever service was
	''' set before is kept.
	''' </summary>
	Public Function SetService(objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect() Then
			G_objService = objSvc
			Return True
		End If
		Return False
	End Function

	''' <summary>
	''' The setter writes the state directly and does not pass through ChangeObjStatus, so a caller
	''' can force a later SaveToDB to insert, update or skip.
	''' </summary>
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Messages are appended by the load, save and delete paths and never reset by them, so old
	''' text can remain after a later failure.
	''' </summary>
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property


	''' <summary>
	''' The setter does not mark the object Changed. Changing the ID of a Ready object only points
	''' the next update at another row.
	''' </summary>
	Public Property TsMatCustomerID() As Integer
		Get
			Return lTsMatCustomerID
		End Get
		Set
			lTsMatCustomerID = Value
		End Set
	End Property

	Public Property MaterialNo() As String
		Get
			Return strMaterialNo
		End Get
		Set
			' The setter compares first, so assigning the same value leaves a Ready object Ready
			' and saves it from a needless update.
			If strMaterialNo <> Value Then
				strMaterialNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoStyleNo() As String
		Get
			Return strCargoStyleNo
		End Get
		Set
			If strCargoStyleNo <> Value Then
				strCargoStyleNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoCodeNo() As String
		Get
			Return strCargoCodeNo
		End Get
		Set
			If strCargoCodeNo <> Value Then
				strCargoCodeNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CustomerNo() As String
		Get
			Return strCustomerNo
		End Get
		Set
			If strCustomerNo <> Value Then
				strCustomerNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property BarCode() As String
		Get
			Return strBarCode
		End Get
		Set
			If strBarCode <> Value Then
				strBarCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AlterMax() As Decimal
		Get
			Return cAlterMax
		End Get
		Set
			If cAlterMax <> Value Then
				cAlterMax = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property AlertMin() As Decimal
		Get
			Return cAlertMin
		End Get
		Set
			If cAlertMin <> Value Then
				cAlertMin = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property Note() As String
		Get
			Return strNote
		End Get
		Set
			If strNote <> Value Then
				strNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ValidFlag() As Integer
		Get
			Return lValidFlag
		End Get
		Set
			If lValidFlag <> Value Then
				lValidFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As Date
		Get
			Return dtMakingDate
		End Get
		Set
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			Return strMakingPersonNo
		End Get
		Set
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestDate() As Date
		Get
			Return dtLatestDate
		End Get
		Set
			If dtLatestDate <> Value Then
				dtLatestDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LatestPersonNo() As String
		Get
			Return strLatestPersonNo
		End Get
		Set
			If strLatestPersonNo <> Value Then
				strLatestPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property


	''' <summary>
	''' A negative or omitted key means the current ID. If both are negative, the method returns
	''' False without touching the fields or the message.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		On Error GoTo L1

		If lKey < 0 Then lKey = lTsMatCustomerID
		If lKey < 0 Then Return False

		Dim bRet As Boolean
		bRet = False

		If (G_objService.DB_IsConnect()) Then
			' A missing row also takes the L1 path, so the fields are cleared and the ID becomes
			' -1 rather than keeping stale data.
			If Not LoadDataFromDB(lKey) Then GoTo L1
			lTsMatCustomerID = lKey
			bRet = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If

		' Set only after a full load, so the freshly read fields count as saved and the setters'
		' status updates start from Ready.
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready
		Return bRet

L1:
		ClearData(False)
		strErrorMsg += ErrorToString()
		Return False
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

		If lKey < 0 Then lKey = lTsMatCustomerID
		If lKey < 0 Then Return False

		' Same key already loaded: the fields in memory are kept, the ID drops to -1 and the state
		' flips to UnReady, so the next SaveToDB inserts them as a new row and takes the new ID.
		If lKey = lTsMatCustomerID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready Then
			lTsMatCustomerID = -1
			lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
			Return True
		Else
			' Loading a different key first replaces every field. The ID is then dropped as in the
			' same-key branch.
			If LoadFromDB(lKey) Then
				lTsMatCustomerID = -1
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
				Return True
			Else
				Return False
			End If
		End If
	End Function

	Public Function SaveToDB() As Boolean

		On Error GoTo L2

		If G_objService.DB_IsConnect() Then
			Dim strSQL As String
			' ReadyNoChange, which ChangeObjStatus leaves as it is, falls to Case Else here and is
			' reported as an error.
			Select Case lObjStatus
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
					strSQL = GetInsertSQL()
					G_objService.Sys_WriteDebug("strSQL", strSQL)
					' The new ID comes back from the insert call itself. A result of zero or less
					' counts as a failed insert and leaves the state UnReady.
					lTsMatCustomerID = G_objService.DB_GetInsertID(strSQL, False)
					G_objService.Sys_WriteDebug("lTsMatCustomerID", CStr(lTsMatCustomerID))
					If lTsMatCustomerID > 0 Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready
						Return True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready
					Return True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo L2
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L2
		End If

L2:
		strErrorMsg += ErrorToString()
		Return False
	End Function

	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1

		If lKey < 0 Then lKey = lTsMatCustomerID
		If lKey < 0 Then
			Dim bRet As Boolean
			bRet = False
			strErrorMsg = "请输入编号!"
			Return bRet
		End If

		Dim bRet2 As Boolean
		bRet2 = False
		If G_objService.DB_IsConnect() Then
			Dim strSQL As String
			' Both deletes go out as one batch, joined by CRLF, so the TsMatPrice rows tied to
			' this ID are removed together with the customer row.
			strSQL = "Delete From TsMatCustomer Where TsMatCustomerID= " & CStr(lKey) & vbCrLf
			strSQL += "Delete From TsMatPrice Where TsMatCustomerID= " & CStr(lKey) & vbCrLf
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
				bRet2 = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If

			bRet2 = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		' Runs only on success. It resets every field and sets the ID to -1, so the object can be
		' filled and saved again as a new row.
		ClearData(False)
		Return bRet2
L1:
		strErrorMsg += ErrorToString()
		Return False
	End Function

	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0

		Dim rc As ADODB.Recordset
		' The key is an Integer put straight into the text, so only a number can reach the WHERE
		' clause.
		rc = G_objService.DB_ExecSelectSQL("Select * From TsMatCustomer Where TsMatCustomerID = " & CStr(lKey), False)
		' No matching row closes the recordset and returns False without adding a message, and the
		' fields are left untouched.
		If rc.EOF Then
			rc.Close()
			Return False
		End If
		' The result is set to True before the fields are read. A conversion error while reading
		' still jumps to L0, which returns False.
		LoadDataFromDB = True

		' SB_MyVal and SB_MyTrim wrap each raw field value before conversion, so the typed fields
		' are filled through the service's helpers instead of directly from the recordset.
		lTsMatCustomerID = CInt(G_objService.SB_MyVal(rc.Fields("TsMatCustomerID").Value))
		strMaterialNo = G_objService.SB_MyTrim(rc.Fields("MaterialNo").Value)
		strCargoStyleNo = G_objService.SB_MyTrim(rc.Fields("CargoStyleNo").Value)
		strCargoCodeNo = G_objService.SB_MyTrim(rc.Fields("CargoCodeNo").Value)
		strCustomerNo = G_objService.SB_MyTrim(rc.Fields("CustomerNo").Value)
		strBarCode = G_objService.SB_MyTrim(rc.Fields("BarCode").Value)
		cAlterMax = CDec(G_objService.SB_MyVal(rc.Fields("AlterMax").Value))
		cAlertMin = CDec(G_objService.SB_MyVal(rc.Fields("AlertMin").Value))
		strNote = G_objService.SB_MyTrim(rc.Fields("Note").Value)
		lValidFlag = CInt(G_objService.SB_MyVal(rc.Fields("ValidFlag").Value))
		dtMakingDate = G_objService.DB_MyDate(rc.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rc.Fields("MakingPersonNo").Value)
		dtLatestDate = G_objService.DB_MyDate(rc.Fields("LatestDate").Value)
		strLatestPersonNo = G_objService.SB_MyTrim(rc.Fields("LatestPersonNo").Value)
		rc.Close()
		Exit Function
L0:
		strErrorMsg += ErrorToString()
		' The recordset may already be closed or never assigned, depending on where the error
		' struck, so it is closed only if it is still open.
		If Not rc Is Nothing AndAlso rc.State = CInt(ADODB.ObjectStateEnum.adStateOpen) Then rc.Close()
		Return False
	End Function

	Private Function GetUpdateSQL() As String

		Dim strSQL As String
		strSQL = "Update TsMatCustomer Set "
		' Text values pass through SB_FormatSQLString before they are placed inside single quotes.
		' Numbers are written with CStr and no quotes.
		strSQL += "MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
		strSQL += "CargoStyleNo='" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
		strSQL += "CargoCodeNo='" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"
		strSQL += "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL += "BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "',"
		strSQL += "AlterMax=" & CStr(cAlterMax) & ","
		strSQL += "AlertMin=" & CStr(cAlertMin) & ","
		strSQL += "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL += "ValidFlag=" & CStr(lValidFlag) & ","
		strSQL += "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL += "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' The stamp is taken from Now() at build time, not from dtLatestDate, which keeps its old
		' value in memory until the row is read again.
		strSQL += "LatestDate='" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL += "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "' "
		' The update targets the current ID. A Changed object whose ID is -1 matches no row.
		strSQL += " Where TsMatCustomerID=" & CStr(lTsMatCustomerID)

		GetUpdateSQL = strSQL
	End Function

	Private Function GetInsertSQL() As String

		Dim strSQL As String
		' The ID column is not listed, so the database assigns it, and SaveToDB reads it back
		' through DB_GetInsertID.
		strSQL = "Insert Into TsMatCustomer ("
		strSQL += "MaterialNo,"
		strSQL += "CargoStyleNo,"
		strSQL += "CargoCodeNo,"
		strSQL += "CustomerNo,"
		strSQL += "BarCode,"
		strSQL += "AlterMax,"
		strSQL += "AlertMin,"
		strSQL += "Note,"
		strSQL += "ValidFlag,"
		strSQL += "MakingDate,"
		strSQL += "MakingPersonNo,"
		strSQL += "LatestDate,"
		strSQL += "LatestPersonNo"
		strSQL += ") Values("
		strSQL += "'" & G_objService.SB_FormatSQLString(strMaterialNo) & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strCargoStyleNo) & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strCargoCodeNo) & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strBarCode) & "',"
		strSQL += "" & CStr(cAlterMax) & ","
		strSQL += "" & CStr(cAlertMin) & ","
		strSQL += "'" & G_objService.SB_FormatSQLString(strNote) & "',"
		strSQL += "" & CStr(lValidFlag) & ","
		' Dates are written in a fixed year-month-day form with a 24-hour clock. MakingDate keeps
		' its stored value, while LatestDate gets the current time.
		strSQL += "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL += "'" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL += "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "'"
		strSQL += ")"

		GetInsertSQL = strSQL
	End Function


	''' <summary>
	''' Returns the object to the state of a fresh instance: UnReady, ID -1, empty text, zero
	''' limits, ValidFlag set to 1 and the fixed default date in both date fields.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
		lTsMatCustomerID = -1
		strMaterialNo = ""
		strCargoStyleNo = ""
		strCargoCodeNo = ""
		strCustomerNo = ""
		strBarCode = ""
		cAlterMax = 0
		cAlertMin = 0
		strNote = ""
		dtMakingDate = CDate("1900-01-01")
		strMakingPersonNo = ""
		dtLatestDate = CDate("1900-01-01")
		strLatestPersonNo = ""
		lValidFlag = 1
		dtMakingDate = CDate("1900-01-01")
	End Sub


	Private Sub SetDefaultNew()
		ClearData(False)
	End Sub

	''' <summary>
	''' Only Ready becomes Changed. UnReady stays UnReady so that a new object is still inserted,
	''' and Changed and ReadyNoChange are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_UnReady
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_ReadyNoChange
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Ready
				lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
			Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Changed
		End Select
	End Sub

End Class
