Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' One row of table AdvKeyWord2. The status decides what SaveToDB does: New inserts, Changed
''' updates, Clean writes nothing. Failures return False and leave the reason in ErrorMessage.
''' </summary>
Public Class AdvKeyWord2 : Inherits CalvoBex.SysBaseCargo
	
	Private lObjStatus As SysConst.SysObjStatusConstants 'Objec Status
	Private strErrorMsg As String
	
	'--- Prperty List ------------------------------------
	
	Private lKeyWord2ID As Integer
	Private strKeyWord2Name As String
	Private strKeyWordMstType As String
	Private strKeyWord2Note As String
	Private strKeyURL As String
	'END OF *** Class Prperty List ***
	
	
	'--- Property Define Section  ---------------------------------------
	'=== Basic Property Procedure: Share with DataBase Table ===
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		' Without a live connection the service is not stored, and any earlier one stays in
		' use.
		If objSvc.DB_IsConnect Then
			G_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	
	'=== Object status
	Public Property ObjStatus() As SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		
		Set(ByVal Value As SysObjStatusConstants)
			' The status chosen here decides what SaveToDB does, e.g. Clean makes it write
			' nothing.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	'=== Error message: 
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	''' <summary>
	''' Setting the ID does not mark the object Changed. It only picks the row used by
	''' LoadFromDB, CopyFromDB, Delete and the update.
	''' </summary>
	Public Property KeyWord2ID() As Integer
		Get
			KeyWord2ID = lKeyWord2ID
		End Get
		Set(ByVal Value As Integer)
			lKeyWord2ID = Value
		End Set
	End Property
	
	Public Property KeyWord2Name() As String
		Get
			KeyWord2Name = strKeyWord2Name
		End Get
		Set(ByVal Value As String)
			' Assigning an equal value leaves the status alone.
			If strKeyWord2Name <> Value Then
				strKeyWord2Name = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property KeyWordMstType() As String
		Get
			KeyWordMstType = strKeyWordMstType
		End Get
		Set(ByVal Value As String)
			If strKeyWordMstType <> Value Then
				strKeyWordMstType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property KeyWord2Note() As String
		Get
			KeyWord2Note = strKeyWord2Note
		End Get
		Set(ByVal Value As String)
			If strKeyWord2Note <> Value Then
				strKeyWord2Note = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property KeyURL() As String
		Get
			KeyURL = strKeyURL
		End Get
		Set(ByVal Value As String)
			If strKeyURL <> Value Then
				strKeyURL = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	'END OF *** Property  Define Section ***
	
	
	'**************************************************
	'*** Load Data From DataBase
	'*** input: Optional Integer: ID
	'*** Output: Boolean:
	'*** Memo: This is a template for all subs or functions
	'***  		All sub or functions rewrite from this template,
	'*** 		only change some essential variable and conditions.
	'**************************************************
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		' The default of -1 means the object's own ID is used. An ID still below zero means no
		' row is known, and False comes back with the data and ErrorMessage untouched.
		If lKey < 0 Then lKey = lKeyWord2ID
		
		If lKey < 0 Then Return False
		
		LoadFromDB = False
		'--- Check Connection ---
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) = False Then GoTo L1
			lKeyWord2ID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' Clean is set only after the read succeeds, because LoadDataFromDB writes the fields
		' directly and bypasses the setters that would mark Changed.
		lObjStatus = SysObjStatusConstants.SysObjClean
		Exit Function
L1: 
		' A failed load resets the object to a blank New record with ID -1.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
		
	End Function
	
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lKeyWord2ID
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lKeyWord2ID And lObjStatus = SysObjStatusConstants.SysObjClean Then 
			lKeyWord2ID = -1
			lObjStatus = SysObjStatusConstants.SysObjNew
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) = True Then 
			' LoadFromDB leaves the status Clean, so New must be set after it returns. The ID
			' of -1 keeps the copy from pointing at the source row.
			lKeyWord2ID = -1
			lObjStatus = SysObjStatusConstants.SysObjNew
			CopyFromDB = True
		Else
			CopyFromDB = False
		End If
	End Function
	
	Public Function SaveToDB() As Boolean
		On Error GoTo L2
		
		If G_objService.DB_IsConnect Then
			Dim strSQL As String
			
			Select Case lObjStatus
				Case SysObjStatusConstants.SysObjNew
					strSQL = GetInsertSQL
					' The value from DB_GetInsertID becomes the key, and only a value above
					' zero counts as success. On failure the ID keeps that returned value and
					' the status stays New.
					lKeyWord2ID = G_objService.DB_GetInsertID(strSQL, False)
					If lKeyWord2ID > 0 Then
						lObjStatus = SysObjStatusConstants.SysObjClean
						Return True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.SysObjChanged
					strSQL = GetUpdateSQL
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysObjStatusConstants.SysObjClean
						Return True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo L2
					End If
				Case SysObjStatusConstants.SysObjClean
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
		' Messages are appended here and ClearData does not reset them. ErrorToString adds the
		' text of the current runtime error, if one was raised.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
		
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		If lKey < 0 Then lKey = lKeyWord2ID
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Return False
		End If
		
		Delete = False
		
		'--- Check Connection ---
		If G_objService.DB_IsConnect Then
			' The integer key is joined straight into the text, e.g. key 15 gives "Delete From
			' AdvKeyWord2 Where KeyWord2ID= 15".
			Dim strSQL As String = "Delete From AdvKeyWord2 Where KeyWord2ID= " & lKey
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysObjStatusConstants.SysObjNew
				Delete = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo L1
			End If
			Delete = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' This runs even when lKey named another row, so this object is reset to a blank New
		' record either way.
		ClearData()
		Exit Function
L1: 
		strErrorMsg = strErrorMsg & ErrorToString()
		Delete = False
	End Function
	
	'**************************************************
	'*** Load Data From DataBase
	'*** input: Integer: ID
	'*** Output: Boolean:
	'**************************************************
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0
		
		Dim RecLoc As Recordset = Nothing
		RecLoc = G_objService.DB_ExecSelectSQL("Select * From AdvKeyWord2 Where KeyWord2ID = " & lKey, False)
		' No matching row gives False without adding a message. Only the first row is read.
		If RecLoc.EOF Then
			LoadDataFromDB = False 'Can not load
			RecLoc.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True 'Can load
		
		With Me
			'Basic Property Loarding
			.lKeyWord2ID = G_objService.SB_MyVal(RecLoc.Fields("KeyWord2ID").Value)
			.strKeyWord2Name = G_objService.SB_MyTrim(RecLoc.Fields("KeyWord2Name").Value)
			.strKeyWordMstType = G_objService.SB_MyTrim(RecLoc.Fields("KeyWordMstType").Value)
			.strKeyWord2Note = G_objService.SB_MyTrim(RecLoc.Fields("KeyWord2Note").Value)
			.strKeyURL = G_objService.SB_MyTrim(RecLoc.Fields("KeyURL").Value)
		End With
		
		RecLoc.Close()
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		LoadDataFromDB = False
		If Not RecLoc Is Nothing Then
			If RecLoc.State = ObjectStateEnum.adStateOpen Then RecLoc.Close()
		End If
	End Function
	
	'**************************************************
	'*** Create UpdateSQL String
	'*** input nothing
	'*** Output: String: SQLString
	'*** Memo: This is a template for all subs or functions
	'***  All sub or functions rewrite from this template,
	'*** only change some essential variable and conditions.
	'**************************************************
	Private Function GetUpdateSQL() As String
		With Me
			Dim strSQL As String
			' Every column is written whether or not it changed. Text goes through
			' SB_FormatSQLString before it is placed between single quotes.
			strSQL = "Update AdvKeyWord2 Set " & "KeyWord2Name='" & G_objService.SB_FormatSQLString(.strKeyWord2Name) & "'," & "KeyWordMstType='" & G_objService.SB_FormatSQLString(.strKeyWordMstType) & "'," & "KeyWord2Note='" & G_objService.SB_FormatSQLString(.strKeyWord2Note) & "'," & "KeyURL='" & G_objService.SB_FormatSQLString(.strKeyURL) & "'"
			
			' For example, ID 7 with name "A" and the other fields empty gives "... KeyURL=''
			' Where KeyWord2ID=7".
			strSQL = strSQL & " Where KeyWord2ID=" & .lKeyWord2ID
			
			'Return results
			GetUpdateSQL = strSQL
			
		End With
	End Function
	
	'**************************************************
	'*** Create InsertSQL String
	'*** input nothing
	'*** Output: String: SQLString
	'*** Memo: This is a template for all subs or functions
	'***  All sub or functions rewrite from this template,
	'*** only change some essential variable and conditions.
	'**************************************************
	Private Function GetInsertSQL() As String
		With Me
			Dim strSQL As String
			' -- Basic properties --
			strSQL = "Insert Into AdvKeyWord2 ("
			' KeyWord2ID is not sent, since SaveToDB takes the new key from DB_GetInsertID.
			' The column order here must match the value order below.
			strSQL = strSQL & "KeyWord2Name,"
			strSQL = strSQL & "KeyWordMstType,"
			strSQL = strSQL & "KeyWord2Note,"
			strSQL = strSQL & "KeyURL"
			
			strSQL = strSQL & ") Values("
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyWord2Name) & "',"
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyWordMstType) & "',"
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyWord2Note) & "',"
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyURL) & "'"

			strSQL = strSQL & ")"
			
			'Return result
			GetInsertSQL = strSQL
		End With
	End Function
	
	'**************************************************
	'*** Clear Data
	'*** Input: Optional Boolean:
	'*** Output: Nothing:
	'*** Memo: This is a template for all subs or functions
	'***  All sub or functions rewrite from this template,
	'*** only change some essential variable and conditions.
	'**************************************************
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		' -1 is the no-row marker that LoadFromDB, CopyFromDB and Delete test with lKey < 0.
		lObjStatus = SysObjStatusConstants.SysObjNew
		
		'Basic Property
		lKeyWord2ID = -1
		strKeyWord2Name = ""
		strKeyWordMstType = ""
		strKeyWord2Note = ""
		strKeyURL = ""
	End Sub
	
	Private Sub SetDefaultNew()
		
		ClearData()
	End Sub
	
	'*** Change Object State ****
	Private Sub ChangeObjStatus()
		' Only Clean moves to Changed. A New record stays New so it is still inserted, and a
		' Deleted one stays Deleted.
		Select Case lObjStatus
			Case SysObjStatusConstants.SysObjNew 'Do nothing change
			Case SysObjStatusConstants.SysObjChanged 'Do nothing change
			Case SysObjStatusConstants.SysObjClean
				lObjStatus = SysObjStatusConstants.SysObjChanged
			Case SysObjStatusConstants.SysObjDeleted 'Do nothing change
		End Select
	End Sub
	'END OF *** Class Module ***
End Class
'End of Class module for this property
