Option Strict Off
Option Explicit On


Imports CalvoBex

''' <summary>
''' Holds one SvcOrderStock row in fields and keeps lObjStatus in step with the database. A new
''' instance starts as a blank NEW record with key -1. SetService must succeed before any database
''' method is called, because LoadFromDB, SaveToDB and Delete all go through G_objService without
''' checking it first.
''' </summary>
Public Class SvcOrderStock
	Inherits CalvoBex.SysBaseCargo
	
	''' <summary>
	''' Lifecycle flag that chooses what SaveToDB does: NEW inserts, DIRTY updates, CLEAN writes
	''' nothing, and any other value is an error.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Messages are appended to this string and never replaced, so it can hold text from several
	''' failed calls.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' -1 means the object has no database row yet; LoadFromDB and Delete use this value when they
	''' are called without a key.
	''' </summary>
	Private lOrderStockID As Int32
	Private lOrderBillID As Int32
	Private lHBillID As Int32
	Private strStockCode As String
	Private strStockCompanyNo As String
	Private dtStockDate As Date
    Private lStatusStockType As Int32
	Private strStockNote As String
	Private strBadNote As String
	Private dtStockOutDate As Date
	Private dtStockCutDate As Date
    Private lStkGetType As Int32
	Private strStkGetTime As String
	Private strStkGetContactor As String
	Private strStkGetAddress As String
	Private strStkGetTel As String
	
	Public Sub New()
		SetDefaultNew()
	End Sub

	''' <summary>
	''' Stores the service only when its database is connected. On a disconnected service it returns
	''' False and leaves G_objService as it was.
	''' </summary>
	Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
			Call SetDefault()
		Else
			SetService = False
		End If
	End Function

	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			' Assigning the status directly skips ChangeObjStatus, so a caller can force NEW or
			' DIRTY to make SaveToDB insert or update.
			If lObjStatus <> Value Then
				lObjStatus = Value
				'省略其他动作
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' Unlike the other setters, this one never marks the object dirty. It only chooses which row
	''' LoadFromDB and Delete default to and which row the UPDATE targets.
	''' </summary>
	Public Property OrderStockID() As Int32
		Get
			OrderStockID = lOrderStockID
		End Get
		Set(ByVal Value As Int32)
			lOrderStockID = Value
		End Set
	End Property

	Public Property OrderBillID() As Int32
		Get
			OrderBillID = lOrderBillID
		End Get
		Set(ByVal Value As Int32)
			' Every data setter follows this pattern: only a real change calls ChangeObjStatus.
			' Assigning the same value, including the same date, leaves a CLEAN object clean.
			If lOrderBillID <> Value Then
				lOrderBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property HBillID() As Int32
		Get
			HBillID = lHBillID
		End Get
		Set(ByVal Value As Int32)
			If lHBillID <> Value Then
				lHBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockCode() As String
		Get
			StockCode = strStockCode
		End Get
		Set(ByVal Value As String)
			If strStockCode <> Value Then
				strStockCode = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockCompanyNo() As String
		Get
			StockCompanyNo = strStockCompanyNo
		End Get
		Set(ByVal Value As String)
			If strStockCompanyNo <> Value Then
				strStockCompanyNo = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockDate() As Date
		Get
			StockDate = dtStockDate
		End Get
		Set(ByVal Value As Date)
			If dtStockDate <> Value Then
				dtStockDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StatusStockType() As Int32
		Get
			StatusStockType = lStatusStockType
		End Get
		Set(ByVal Value As Int32)
			If lStatusStockType <> Value Then
				lStatusStockType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockNote() As String
		Get
			StockNote = strStockNote
		End Get
		Set(ByVal Value As String)
			If strStockNote <> Value Then
				strStockNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property BadNote() As String
		Get
			BadNote = strBadNote
		End Get
		Set(ByVal Value As String)
			If strBadNote <> Value Then
				strBadNote = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockCutDate() As Date
		Get
			StockCutDate = dtStockCutDate
		End Get
		Set(ByVal Value As Date)
			If dtStockCutDate <> Value Then
				dtStockCutDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StkGetType() As Int32
		Get
			StkGetType = lStkGetType
		End Get
		Set(ByVal Value As Int32)
			If lStkGetType <> Value Then
				lStkGetType = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StkGetTime() As String
		Get
			StkGetTime = strStkGetTime
		End Get
		Set(ByVal Value As String)
			If strStkGetTime <> Value Then
				strStkGetTime = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StkGetContactor() As String
		Get
			StkGetContactor = strStkGetContactor
		End Get
		Set(ByVal Value As String)
			If strStkGetContactor <> Value Then
				strStkGetContactor = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StkGetAddress() As String
		Get
			StkGetAddress = strStkGetAddress
		End Get
		Set(ByVal Value As String)
			If strStkGetAddress <> Value Then
				strStkGetAddress = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StkGetTel() As String
		Get
			StkGetTel = strStkGetTel
		End Get
		Set(ByVal Value As String)
			If strStkGetTel <> Value Then
				strStkGetTel = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property StockOutDate() As Date
		Get
			StockOutDate = dtStockOutDate
		End Get
		Set(ByVal Value As Date)
			If dtStockOutDate <> Value Then
				dtStockOutDate = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	''' <summary>
	''' With the default key of -1 it falls back to lOrderStockID. A fresh object therefore returns
	''' False at once, without touching the database or its fields.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
		On Error GoTo lLoadFromDB_Error
		
		If lKey < 0 Then lKey = lOrderStockID
		If lKey < 0 Then
			LoadFromDB = False
			Exit Function
		End If
		
		LoadFromDB = False
		If G_objService.DB_IsConnect() Then
			
			' The key is adopted only after the row has been read, so a failed load never leaves a
			' mismatched ID behind.
			If LoadDataFromDB(lKey) Then
				lOrderStockID = lKey
				LoadFromDB = True
			Else
				GoTo lLoadFromDB_Error
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo lLoadFromDB_Error
		End If
		
		' Status is set straight to CLEAN, bypassing the property, so the field assignments just
		' made in LoadDataFromDB never count as edits.
		lObjStatus = SysConst.SysObjStatusConstants.STSTAT_CLEAN
		
		Exit Function
		
' A missing row, a lost connection and a runtime error all end here. ClearData resets the object
' to a blank NEW record and sets the key back to -1.
lLoadFromDB_Error: 
		Call ClearData()
		strErrorMsg = strErrorMsg & ErrorToString
		LoadFromDB = False
		
	End Function

	''' <summary>
	''' Turns an existing row into a new unsaved record with the same values, so the next SaveToDB
	''' inserts a second row instead of updating the first.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean

		If lKey < 0 Then lKey = lOrderStockID
		If lKey < 0 Then
			CopyFromDB = False
			Exit Function
		End If
		
		' When the requested row is already loaded and unchanged, the database is not read again.
		' For example, if row 17 is loaded and clean, CopyFromDB(17) sets NEW and lOrderStockID
		' becomes -1 as below, until SaveToDB's insert sets the new key.
		If lKey = lOrderStockID And lObjStatus = SysConst.SysObjStatusConstants.STSTAT_CLEAN Then
			lOrderStockID = -1
			lObjStatus = SysConst.SysObjStatusConstants.STSTAT_NEW
			CopyFromDB = True
			Exit Function
		End If
		
        If LoadFromDB(lKey) Then
            ' Dropping the key after a fresh load means an accidental update or delete cannot
            ' reach the source row.
            lOrderStockID = -1
            lObjStatus = SysConst.SysObjStatusConstants.STSTAT_NEW

            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

	End Function

	''' <summary>
	''' lFromType and lBillKey are used only on the insert path. They are passed to GetSetIDsString
	''' to link the new row to a bill once it exists.
	''' </summary>
	Public Function SaveToDB(ByVal lFromType As Int32, ByVal lBillKey As Int32) As Boolean
		On Error GoTo lSaveToDB_Error
		
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			
			Select Case lObjStatus
				
				Case SysConst.SysObjStatusConstants.STSTAT_NEW
					
					' A new record with no HBillID but a valid OrderBillID gets its HBillID from
					' the service before the INSERT. Both values are written in the same
					' statement.
					If lHBillID < 0 And lOrderBillID > 0 Then
                        lHBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SHARE_TYPE_ORIGIN , lOrderBillID, SysConst.SvcIDOrderBillConstants.IDBILL_ORDER_STOCK)
					End If
					
					' This runs before GetInsertSQL so that a generated stock code is included in
					' the inserted row.
					Call SetFlowNo()
					
					strSQL = GetInsertSQL()
					' DB_GetInsertID returns the new OrderStockID. Any value of 0 or less is
					' treated as a failed insert.
					lOrderStockID = G_objService.DB_GetInsertID(strSQL, False)
					If lOrderStockID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.STSTAT_CLEAN
						SaveToDB = True
						' The link update runs only after the row has its key, because that key is
						' one of the arguments it needs.
						If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, CType(lFromType, SysConst.SvcTabShareTypeConstants), SysConst.SvcIDOrderBillConstants.IDBILL_ORDER_STOCK, lBillKey, lOrderStockID), False) Then
							strErrorMsg = "关联单据错误!"
							GoTo lSaveToDB_Error
						End If
					Else
						strErrorMsg = "新增数据错误!"
						GoTo lSaveToDB_Error
					End If
					
				Case SysConst.SysObjStatusConstants.STSTAT_DIRTY
					strSQL = GetUpdateSQL()
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.STSTAT_CLEAN
						SaveToDB = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo lSaveToDB_Error
					End If
					
				' A clean object has nothing to write, so it counts as saved without running any
				' SQL.
				Case SysConst.SysObjStatusConstants.STSTAT_CLEAN
					
					SaveToDB = True
					
				' Reached for DELETE or any other status, which includes an object whose Delete
				' call failed after the row was removed.
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo lSaveToDB_Error
					
			End Select
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo lSaveToDB_Error
		End If
		
		Exit Function
		
lSaveToDB_Error: 
		strErrorMsg = strErrorMsg & ErrorToString
		SaveToDB = False
		
	End Function

	Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
		On Error GoTo lDelete_Error
		
		Dim strSQL As String
		Dim blnResult As Boolean
		
		' Same key fallback as LoadFromDB, but here a missing key also sets a message the caller
		' can read.
		If lKey < 0 Then lKey = lOrderStockID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		blnResult = False
		If G_objService.DB_IsConnect Then
			
			strSQL = "Delete SvcOrderStock Where OrderStockID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				' ClearData below overwrites this DELETE status with NEW, so a successful delete
				' leaves a blank new record with key -1.
				lObjStatus = SysConst.SysObjStatusConstants.STSTAT_DELETE
				blnResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo lDelete_Error
			End If
			Delete = True
			
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo lDelete_Error
		End If
		
		Call ClearData()
		
		Delete = blnResult
		Exit Function
		
lDelete_Error: 
		strErrorMsg = strErrorMsg & ErrorToString
		Delete = False
		
	End Function

	''' <summary>
	''' Returns False without setting a message when no row matches. LoadFromDB then sends that case
	''' to its error path.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
		On Error GoTo lLoadDataFromDB_Error
		
		Dim objRS As ADODB.Recordset
		objRS = G_objService.DB_ExecSelectSQL("Select * From SvcOrderStock Where OrderStockID = " & lKey, False)
		If objRS.EOF Then
			LoadDataFromDB = False
			objRS.Close()
			Exit Function
		End If
		LoadDataFromDB = True
		
		' The SB_ and DB_ helpers convert each field value before it is assigned. The columns are
		' read by name, so their order here does not matter.
		lOrderBillID = G_objService.SB_MyVal((objRS.Fields("OrderBillID").Value))
		lHBillID = G_objService.SB_MyVal((objRS.Fields("HBillID").Value))
		strStockCode = G_objService.SB_MyTrim((objRS.Fields("StockCode").Value))
		strStockCompanyNo = G_objService.SB_MyTrim((objRS.Fields("StockCompanyNo").Value))
		dtStockDate = G_objService.DB_MyDate((objRS.Fields("StockDate").Value))
		lStatusStockType = G_objService.SB_MyVal((objRS.Fields("StatusStockType").Value))
		strStockNote = G_objService.SB_MyTrim((objRS.Fields("StockNote").Value))
		strBadNote = G_objService.SB_MyTrim((objRS.Fields("BadNote").Value))
		dtStockOutDate = G_objService.DB_MyDate((objRS.Fields("StockOutDate").Value))
		dtStockCutDate = G_objService.DB_MyDate((objRS.Fields("StockCutDate").Value))

		lStkGetType = G_objService.SB_MyVal((objRS.Fields("StkGetType").Value))
        strStkGetTime = G_objService.SB_MyTrim((objRS.Fields("StkGetTime").Value))
		strStkGetContactor = G_objService.SB_MyTrim((objRS.Fields("StkGetContactor").Value))
		strStkGetAddress = G_objService.SB_MyTrim((objRS.Fields("StkGetAddress").Value))
		strStkGetTel = G_objService.SB_MyTrim((objRS.Fields("StkGetTel").Value))

		objRS.Close()
		
		Exit Function
		
lLoadDataFromDB_Error: 
		strErrorMsg = strErrorMsg & ErrorToString
		LoadDataFromDB = False
		If Not objRS Is Nothing AndAlso objRS.State = ADODB.ObjectStateEnum.adStateOpen Then
			objRS.Close()
		End If
		
	End Function
	
	''' <summary>
	''' Rewrites every data column from the current fields, not only the changed ones, and targets
	''' the row in lOrderStockID. Strings pass through SB_FormatSQLString. Dates are formatted as
	''' text; for example, the empty date becomes '1900-01-01 00:00:00'.
	''' </summary>
	Private Function GetUpdateSQL() As String
		
		Dim strSQL As String
		
		strSQL = "Update SvcOrderStock Set "
		
		strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
		
		strSQL = strSQL & "HBillID=" & lHBillID & ","
		
		strSQL = strSQL & "StockCode='" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strSQL = strSQL & "StockCompanyNo='" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strSQL = strSQL & "StockDate='" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "StatusStockType=" & lStatusStockType & ","
		strSQL = strSQL & "StockNote='" & G_objService.SB_FormatSQLString(strStockNote) & "',"
		strSQL = strSQL & "BadNote='" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL = strSQL & "StockOutDate='" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "StockCutDate='" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"

		strSQL = strSQL & "StkGetType=" & lStkGetType & ","

		strSQL = strSQL & "StkGetTime='" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
		strSQL = strSQL & "StkGetContactor='" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
		strSQL = strSQL & "StkGetAddress='" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
		strSQL = strSQL & "StkGetTel='" & G_objService.SB_FormatSQLString(strStkGetTel) & "'"
		
		strSQL = strSQL & " Where OrderStockID=" & lOrderStockID
		
		GetUpdateSQL = strSQL
		
	End Function

	''' <summary>
	''' Builds the column list in strSQL1 and the value list in strSQL2, and joins them at the end.
	''' The two lists must stay in the same order, with 15 entries each. OrderStockID is not listed,
	''' because its value comes back from DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		
		Dim strSQL1, strSQL2 As String
		
		strSQL1 = "Insert Into SvcOrderStock ("
		
		strSQL1 = strSQL1 & "OrderBillID,"
		
		strSQL1 = strSQL1 & "HBillID,"
		
		strSQL1 = strSQL1 & "StockCode,"
		strSQL1 = strSQL1 & "StockCompanyNo,"
		strSQL1 = strSQL1 & "StockDate,"
		strSQL1 = strSQL1 & "StatusStockType,"
		strSQL1 = strSQL1 & "StockNote,"
		strSQL1 = strSQL1 & "BadNote,"
		strSQL1 = strSQL1 & "StockOutDate,"
		strSQL1 = strSQL1 & "StockCutDate,"

		strSQL1 = strSQL1 & "StkGetType,"

		strSQL1 = strSQL1 & "StkGetTime,"
		strSQL1 = strSQL1 & "StkGetContactor,"
		strSQL1 = strSQL1 & "StkGetAddress,"
		strSQL1 = strSQL1 & "StkGetTel"
		
		strSQL1 = strSQL1 & ") Values("
		
		strSQL2 = lOrderBillID & ","
		
		strSQL2 = strSQL2 & lHBillID & ","
		
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStockCode) & "',"
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStockCompanyNo) & "',"
		strSQL2 = strSQL2 & "'" & Format(dtStockDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL2 = strSQL2 & lStatusStockType & ","
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStockNote) & "',"
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strBadNote) & "',"
        strSQL2 = strSQL2 & "'" & Format(dtStockOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL2 = strSQL2 & "'" & Format(dtStockCutDate, "yyyy-MM-dd HH:mm:ss") & "',"

		strSQL2 = strSQL2 & lStkGetType & ","

		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStkGetTime) & "',"
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStkGetContactor) & "',"
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStkGetAddress) & "',"
		strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strStkGetTel) & "'"
		
		strSQL1 = strSQL1 & strSQL2 & ")"
		
		GetInsertSQL = strSQL1
		
	End Function

	''' <summary>
	''' When bCopy is True, the supplier number is kept and every other field is reset. All callers
	''' shown here use the default, which also clears the supplier number.
	''' </summary>
	Overloads Sub ClearData(Optional ByRef bCopy As Boolean = False)

		If Not bCopy Then
			strStockCompanyNo = ""
		End If

		' Resetting the status to NEW means a later SaveToDB on a cleared object performs an
		' insert.
		lObjStatus = SysConst.SysObjStatusConstants.STSTAT_NEW
		
		lOrderStockID = -1
		' The -1 bill IDs are what allow SaveToDB to derive HBillID from OrderBillID on insert.
		lOrderBillID = -1
		lHBillID = -1
		strStockCode = ""
		' 1900-01-01 stands for an empty date, and it is saved to the database in that form.
		dtStockDate = CDate("1900-01-01")
		lStatusStockType = 0
		strStockNote = ""
		strBadNote = ""
        dtStockOutDate = CDate("1900-01-01")
		dtStockCutDate = CDate("1900-01-01")

		lStkGetType = 0

		strStkGetTime = ""
		strStkGetContactor = ""
		strStkGetAddress = ""
		strStkGetTel = ""
		
	End Sub
	
	Private Sub SetDefaultNew()
		Call ClearData()
	End Sub

	''' <summary>
	''' Only CLEAN moves to DIRTY. A NEW record stays NEW so that editing it still leads to an
	''' insert, and DIRTY and DELETE are left as they are.
	''' </summary>
	Private Sub ChangeObjStatus()
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.STSTAT_NEW
				
			Case SysConst.SysObjStatusConstants.STSTAT_DIRTY
				
			Case SysConst.SysObjStatusConstants.STSTAT_CLEAN
				lObjStatus = SysConst.SysObjStatusConstants.STSTAT_DIRTY
				
			Case SysConst.SysObjStatusConstants.STSTAT_DELETE
				
		End Select
	End Sub
	
	Private Sub SetFlowNo()
		' A stock code the caller has already set is kept. If the service returns an empty flow
		' number, the code stays empty and the row is still inserted.
		If strStockCode = "" Then
			Dim strFlowNo As String
			strFlowNo = G_objService.FL_GenerateFlowNo(9, "")
			If strFlowNo <> "" Then
				strStockCode = strFlowNo
			End If
		End If
	End Sub
	
	Private Sub SetDefault()
		
	End Sub
End Class
