Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' One row of table AdvKeyWord3, with the same status rules as AdvKeyWord2: New inserts,
''' Changed updates, Clean writes nothing.
''' </summary>
Public Class AdvKeyWord3 : Inherits CalvoBex.SysBaseCargo
	'A class module to provide base property and method for table: AdvKeyWord3
	'See sample please read "How to create class module.doc"
	
	Private lObjStatus As SysConst.SysObjStatusConstants 'Objec Status
	Private strErrorMsg As String
	
	'--- Prperty List ------------------------------------
	
	Private lKeyWord3ID As Integer
	Private strKeyWord3Name As String
	Private strKeyWord3Note As String
	'END OF *** Class Prperty List ***
	
	
	'--- Property Define Section  ---------------------------------------
	'=== Basic Property Procedure: Share with DataBase Table ===
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		' A service without a live connection is refused, and any earlier one is kept.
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
			' The forced status decides SaveToDB's action, e.g. Clean skips the write.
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
	''' Setting the ID does not mark the object Changed. It only picks the row that load, copy,
	''' delete and update use.
	''' </summary>
	Public Property KeyWord3ID() As Integer
		Get
			KeyWord3ID = lKeyWord3ID
		End Get
		Set(ByVal Value As Integer)
			lKeyWord3ID = Value
		End Set
	End Property
	
	Public Property KeyWord3Name() As String
		Get
			KeyWord3Name = strKeyWord3Name
		End Get
		Set(ByVal Value As String)
			' An equal value leaves the status alone.
			If strKeyWord3Name <> Value Then
				strKeyWord3Name = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property KeyWord3Note() As String
		Get
			KeyWord3Note = strKeyWord3Note
		End Get
		Set(ByVal Value As String)
			If strKeyWord3Note <> Value Then
				strKeyWord3Note = Value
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
		
		' -1 means the object's own ID. Below zero after that means no row is known, and False
		' returns with nothing changed.
		If lKey < 0 Then lKey = lKeyWord3ID
		
		If lKey < 0 Then Return False
		
		LoadFromDB = False
		'--- Check Connection ---
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) = False Then GoTo L1
			lKeyWord3ID = lKey
			LoadFromDB = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo L1
		End If
		
		' Clean comes last because LoadDataFromDB fills the fields without the setters.
		lObjStatus = SysObjStatusConstants.SysObjClean
		Exit Function
L1: 
		' A failed load leaves a blank New record with ID -1.
		ClearData()
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
		
	End Function
	
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		If lKey < 0 Then lKey = lKeyWord3ID
		
		If lKey < 0 Then
			CopyFromDB = False
		ElseIf lKey = lKeyWord3ID And lObjStatus = SysObjStatusConstants.SysObjClean Then 
			lKeyWord3ID = -1
			lObjStatus = SysObjStatusConstants.SysObjNew
			CopyFromDB = True
		ElseIf LoadFromDB(lKey) = True Then 
			' LoadFromDB has just set Clean, so New must follow it. ID -1 detaches the copy
			' from the source row.
			lKeyWord3ID = -1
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
					' The returned value becomes the key, and only a value above zero counts
					' as success. On failure the ID holds that value and the status stays New.
					lKeyWord3ID = G_objService.DB_GetInsertID(strSQL, False)
					If lKeyWord3ID > 0 Then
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
		' Appends to any earlier message, with the current runtime error text if one was
		' raised. ClearData does not reset the message.
		strErrorMsg = strErrorMsg & ErrorToString()
		Return False
		
	End Function
	
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo L1
		
		If lKey < 0 Then lKey = lKeyWord3ID
		
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Return False
		End If
		
		Delete = False
		
		'--- Check Connection ---
		If G_objService.DB_IsConnect Then
			' The integer key is placed in the text unquoted, e.g. key 9 gives "... Where
			' KeyWord3ID= 9".
			Dim strSQL As String = "Delete From AdvKeyWord3 Where KeyWord3ID= " & lKey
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
		
		' This runs whichever row lKey named, so this object always ends blank and New after a
		' delete.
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
		
		Dim RecLoc As Recordset
		RecLoc = G_objService.DB_ExecSelectSQL("Select * From AdvKeyWord3 Where KeyWord3ID = " & lKey, False)
		' No matching row gives False with no message. Only the first row is read.
		If RecLoc.EOF Then
			LoadDataFromDB = False 'Can not load
			RecLoc.Close()
			Exit Function
		End If
		
		LoadDataFromDB = True 'Can load
		
		With Me
			'Basic Property Loarding
			.lKeyWord3ID = G_objService.SB_MyVal(RecLoc.Fields("KeyWord3ID").Value)
			.strKeyWord3Name = G_objService.SB_MyTrim(RecLoc.Fields("KeyWord3Name").Value)
			.strKeyWord3Note = G_objService.SB_MyTrim(RecLoc.Fields("KeyWord3Note").Value)
		End With
		RecLoc.Close()
		
		Exit Function
L0: 
		strErrorMsg = strErrorMsg & ErrorToString()
		If Not RecLoc Is Nothing AndAlso RecLoc.State = ObjectStateEnum.adStateOpen Then RecLoc.Close()
		LoadDataFromDB = False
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
			' Both columns are written even if only one changed, each passed through
			' SB_FormatSQLString.
			strSQL = "Update AdvKeyWord3 Set " & "KeyWord3Name='" & G_objService.SB_FormatSQLString(.strKeyWord3Name) & "'," & "KeyWord3Note='" & G_objService.SB_FormatSQLString(.strKeyWord3Note) & "'"
			
			' For example, ID 4, name "B" and an empty note give "Update AdvKeyWord3 Set
			' KeyWord3Name='B',KeyWord3Note='' Where KeyWord3ID=4".
			strSQL = strSQL & " Where KeyWord3ID=" & .lKeyWord3ID
			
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
			strSQL = "Insert Into AdvKeyWord3 ("
			' The ID column is not sent, since SaveToDB reads the new key from DB_GetInsertID.
			' The column order must match the values below.
			strSQL = strSQL & "KeyWord3Name,"
			strSQL = strSQL & "KeyWord3Note"
			
			strSQL = strSQL & ") Values("
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyWord3Name) & "',"
			strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(.strKeyWord3Note) & "'"
			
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
		
		' -1 is the no-row marker tested by lKey < 0 elsewhere in this class.
		lObjStatus = SysObjStatusConstants.SysObjNew
		
		'Basic Property
		lKeyWord3ID = -1
		strKeyWord3Name = ""
		strKeyWord3Note = ""
	End Sub
	
	Private Sub SetDefaultNew()
		
		ClearData()
	End Sub
	
	'*** Change Object State ****
	Private Sub ChangeObjStatus()
		' Only Clean moves to Changed, so a New record still inserts and a Deleted one stays
		' Deleted.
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
