' Maps one row of the SvcExpressDtl table to an object and tracks whether the fields in memory
' still match that row. Data setters call ChangeObjStatus, which turns a Loaded object into
' Changed; SaveToDB then picks insert, update or no SQL from that status. LoadFromDB fills the
' fields through LoadDataFromDB and marks the object Loaded, while CopyFromDB loads a row and then
' detaches the key so the next save inserts a new row. SetService must first be given a connected
' SysServer, since every database method goes through the G_objService it assigns.
Option Explicit On
Option Strict On
Imports ADODB
Imports CalvoBex

Public Class SvcExpressDtl
	Inherits SysBaseCargo
	''' <summary>
	''' Lifecycle status: New means no row yet, Loaded means the fields match the row, Changed means
	''' a setter altered a loaded object; SaveToDB branches on it.
	''' </summary>
	Dim lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Failures append ErrorToString to this text and no method here resets it, so messages pile up
	''' across calls.
	''' </summary>
	Dim strErrorMsg As String

	''' <summary>
	''' Row key; -1 means no row (after ClearData or CopyFromDB), and an insert replaces it with the
	''' ID the database returns.
	''' </summary>
	Dim lExpressDtlID As Integer
	Dim strCustomDocNo As String
	Dim strCustomDocCode As String
	Dim strDocName As String
	Dim lDocType As Integer
	Dim strDocNote As String
	Dim strMakingPersonNo As String
	Dim dtMakingDate As Date
	Dim lOrderCustomDocID As Integer
	Dim lExpressID As Integer


	Public Sub New()
		MyBase.New()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' Keeps the earlier service when the new one is not connected, and reports that by returning
	''' False.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Assigns directly without ChangeObjStatus, so a caller can force a status, e.g.
			' Changed to make SaveToDB issue an update.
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
	Public Property ExpressDtlID() As Integer
		Get
			ExpressDtlID = lExpressDtlID
		End Get
		Set(ByVal Value As Integer)
			lExpressDtlID = Value
		End Set
	End Property
	Public Property CustomDocNo() As String
		Get
			CustomDocNo = strCustomDocNo
		End Get
		Set(ByVal Value As String)
			' Only a real change marks the object; setting CustomDocNo to its current value on a
			' Loaded object leaves it Loaded, so SaveToDB runs no SQL.
			If strCustomDocNo <> Value Then
				strCustomDocNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property CustomDocCode() As String
		Get
			CustomDocCode = strCustomDocCode
		End Get
		Set(ByVal Value As String)
			If strCustomDocCode <> Value Then
				strCustomDocCode = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DocName() As String
		Get
			DocName = strDocName
		End Get
		Set(ByVal Value As String)
			If strDocName <> Value Then
				strDocName = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DocType() As Integer
		Get
			DocType = lDocType
		End Get
		Set(ByVal Value As Integer)
			If lDocType <> Value Then
				lDocType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property DocNote() As String
		Get
			DocNote = strDocNote
		End Get
		Set(ByVal Value As String)
			If strDocNote <> Value Then
				strDocNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			If dtMakingDate <> Value Then
				dtMakingDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property OrderCustomDocID() As Integer
		Get
			OrderCustomDocID = lOrderCustomDocID
		End Get
		Set(ByVal Value As Integer)
			If lOrderCustomDocID <> Value Then
				lOrderCustomDocID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	Public Property ExpressID() As Integer
		Get
			ExpressID = lExpressID
		End Get
		Set(ByVal Value As Integer)
			If lExpressID <> Value Then
				lExpressID = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	''' <summary>
	''' The key defaults to the current ID; a negative result is rejected without touching the
	''' fields. Any failure, including no matching row, goes to the error path, which calls
	''' ClearData and so leaves the object empty and New.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bAns As Boolean

		On Error GoTo errLoadFromDB

		If lKey < 0 Then
			lKey = lExpressDtlID
		End If
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If
		bAns = False
		If G_objService.DB_IsConnect() Then
			' LoadDataFromDB returns False when no row has this key, which sends the call to the
			' error path.
			If LoadDataFromDB(lKey) Then
				lExpressDtlID = lKey
				bAns = True
			Else
				GoTo errLoadFromDB
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errLoadFromDB
		End If
		'成功完成后
		lObjStatus = SysConst.SysObjStatusConstants.objLoaded
		' Loaded is set only here: LoadDataFromDB writes the private fields, not the setters, so
		' nothing marked the object Changed while loading.
		LoadFromDB = bAns
		Exit Function

errLoadFromDB:
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadFromDB = False
	End Function

	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lExpressDtlID
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		' When the key is the record already loaded, no query runs: the fields in memory become
		' the copy, and as on the reload path the key drops to -1 and the status flips to New.
		If lKey = lExpressDtlID Then
			' With the same key but status Changed or New, control falls through to a fresh load,
			' which overwrites any unsaved edits with the stored row.
			If lObjStatus = SysConst.SysObjStatusConstants.objLoaded Then
				lExpressDtlID = -1
				lObjStatus = SysConst.SysObjStatusConstants.objNew
				CopyFromDB = True
				Exit Function
			End If
		End If
		' For another key the row is loaded and then detached. Example: holding row 5,
		' CopyFromDB(7) brings in row 7's fields with ID -1 and status New, so the next SaveToDB
		' inserts a new row.
		If LoadFromDB(lKey) Then
			lExpressDtlID = -1
			lObjStatus = SysConst.SysObjStatusConstants.objNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	''' <summary>
	''' New inserts, Changed updates the row named by lExpressDtlID, Loaded returns True without
	''' SQL, and any other status fails.
	''' </summary>
	Public Function SaveToDB() As Boolean
		Dim strSQL As String
		Dim bAns As Boolean

		On Error GoTo errSaveToDB

		If G_objService.DB_IsConnect() Then
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.objNew
					'新增状态
					strSQL = GetInsertSQL()
					lExpressDtlID = G_objService.DB_GetInsertID(strSQL, False)
					' Only a positive returned ID counts as success; otherwise lExpressDtlID keeps
					' the 0 or negative value and the object stays New.
					If lExpressDtlID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.objLoaded
						bAns = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo errSaveToDB
					End If

				Case SysConst.SysObjStatusConstants.objChanged
					'更新状态
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.objLoaded
						bAns = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo errSaveToDB
					End If
				Case SysConst.SysObjStatusConstants.objLoaded
					bAns = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo errSaveToDB
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errSaveToDB
		End If

		SaveToDB = bAns
		Exit Function

errSaveToDB:
		strErrorMsg = strErrorMsg & ErrorToString()
		SaveToDB = False
	End Function
	''' <summary>
	''' Deletes by the given key, which may name a row other than the loaded one; after a successful
	''' delete ClearData resets this object in either case.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		Dim strSQL As String
		Dim bAns As Boolean

		On Error GoTo errDelete

		If lKey < 0 Then
			lKey = lExpressDtlID
		End If
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		bAns = False
		If G_objService.DB_IsConnect() Then
			strSQL = "Delete From SvcExpressDtl Where ExpressDtlID= " & CStr(lKey)
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysConst.SysObjStatusConstants.objNew
				bAns = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo errDelete
			End If
			bAns = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo errDelete
		End If
		Call ClearData()
		Delete = bAns
		Exit Function
errDelete:
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function

	''' <summary>
	''' Reads the row for lKey into the fields after passing each value through the service's trim,
	''' numeric and date helpers; CInt turns numeric columns into Integer.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		Dim strSQL As String
		Dim oRecord As Recordset
		Dim bFinded As Boolean

		On Error GoTo errLoadData

		strSQL = "Select * From SvcExpressDtl Where ExpressDtlID = " & CStr(lKey)
		oRecord = G_objService.DB_ExecSelectSQL(strSQL, False)

		' No row: the function returns its default False and leaves the fields as they were, so
		' LoadFromDB's error path clears them.
		If oRecord.EOF Then
			bFinded = False
			oRecord.Close()
			Exit Function
		Else
			bFinded = True
		End If
		strCustomDocNo = G_objService.SB_MyTrim(oRecord.Fields("CustomDocNo").Value)
		strCustomDocCode = G_objService.SB_MyTrim(oRecord.Fields("CustomDocCode").Value)
		strDocName = G_objService.SB_MyTrim(oRecord.Fields("DocName").Value)
		lDocType = CInt(G_objService.SB_MyVal(oRecord.Fields("DocType").Value))
		strDocNote = G_objService.SB_MyTrim(oRecord.Fields("DocNote").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(oRecord.Fields("MakingPersonNo").Value)
		dtMakingDate = G_objService.DB_MyDate(oRecord.Fields("MakingDate").Value)
		lOrderCustomDocID = CInt(G_objService.SB_MyVal(oRecord.Fields("OrderCustomDocID").Value))
		lExpressID = CInt(G_objService.SB_MyVal(oRecord.Fields("ExpressID").Value))
		oRecord.Close()
		LoadDataFromDB = bFinded
		Exit Function
errLoadData:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The select itself may have failed before oRecord was assigned, so it is checked for
		' Nothing and an open state before closing.
		If Not oRecord Is Nothing Then
			If oRecord.State = ObjectStateEnum.adStateOpen Then oRecord.Close()
		End If
		LoadDataFromDB = False
	End Function

	''' <summary>
	''' Text columns are quoted after SB_FormatSQLString, numbers go through CStr, and the WHERE
	''' clause uses the current lExpressDtlID, so the key must be the loaded row's.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		strSQL = "Update SvcExpressDtl Set "
		strSQL = strSQL & "CustomDocNo='" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
		strSQL = strSQL & "CustomDocCode='" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
		strSQL = strSQL & "DocName='" & G_objService.SB_FormatSQLString(strDocName) & "',"
		strSQL = strSQL & "DocType=" & CStr(lDocType) & ","
		strSQL = strSQL & "DocNote='" & G_objService.SB_FormatSQLString(strDocNote) & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		' Fixed date format; ClearData's default date is written as '1900-01-01 00:00:00'.
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "OrderCustomDocID=" & CStr(lOrderCustomDocID) & ","
		strSQL = strSQL & "ExpressID=" & CStr(lExpressID) & ""
		strSQL = strSQL & " Where ExpressDtlID=" & CStr(lExpressDtlID)
		GetUpdateSQL = strSQL
	End Function

	''' <summary>
	''' Same nine columns as the update, in the same order; ExpressDtlID is left out because
	''' SaveToDB reads it back from DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String

		strSQL = "Insert Into SvcExpressDtl ("
		strSQL = strSQL & "CustomDocNo,"
		strSQL = strSQL & "CustomDocCode,"
		strSQL = strSQL & "DocName,"
		strSQL = strSQL & "DocType,"
		strSQL = strSQL & "DocNote,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "OrderCustomDocID,"
		strSQL = strSQL & "ExpressID"
		strSQL = strSQL & ") Values("
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomDocCode) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocName) & "',"
		strSQL = strSQL & CStr(lDocType) & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDocNote) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & CStr(lOrderCustomDocID) & ","
		strSQL = strSQL & CStr(lExpressID) & ""
		strSQL = strSQL & ")"
		GetInsertSQL = strSQL
	End Function

	''' <summary>
	''' Puts the object back to New with -1 for all IDs, 0 for DocType, empty strings and 1900-01-01
	''' for the date; strErrorMsg is left as is.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		lObjStatus = SysConst.SysObjStatusConstants.objNew
		lExpressDtlID = -1
		strCustomDocNo = ""
		strCustomDocCode = ""
		strDocName = ""
		lDocType = 0
		strDocNote = ""
		strMakingPersonNo = ""
		dtMakingDate = CDate("1900-01-01")
		lOrderCustomDocID = -1
		lExpressID = -1
	End Sub
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only Loaded becomes Changed; a New object stays New so it is still inserted, and Changed or
	''' Deleted stay as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.objNew
				'新增状态,暂时不作状态修改
			Case SysConst.SysObjStatusConstants.objChanged
				'已改变的状态,暂时不作状态修改
			Case SysConst.SysObjStatusConstants.objLoaded
				'读取状态,修改状态为已改变
				lObjStatus = SysConst.SysObjStatusConstants.objChanged
			Case SysConst.SysObjStatusConstants.objDeleted
				'已删除状态,暂时不作状态修改
		End Select
	End Sub
End Class
