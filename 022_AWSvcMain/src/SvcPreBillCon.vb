' Holds one SvcPreBillCon row (a pre-bill ID, a container type number and a container count) in
' memory and moves it to and from the database through the service stored by SetService. Loading
' sets the status to sosLoad. Changing PreBillID, ContainerTypeNo or ContainerCount through their
' setters moves a loaded object to sosModify through ChangeObjStatus, and ClearData resets it to
' sosNew with ID -1. SaveToDB picks INSERT, UPDATE or no write from that status, so callers set
' fields first and save last. Failures return False and leave text in ErrorMessage instead of
' raising.
Option Strict Off
Option Explicit On
Imports CalvoBex

Public Class SvcPreBillCon
	Inherits CalvoBex.SysBaseCargo

#Region "私有变量"
	''' <summary>
	''' Drives SaveToDB: sosNew inserts, sosModify updates and sosLoad skips the write; any other
	''' value makes SaveToDB fail.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Some failures assign a fixed message and the error handler then appends ErrorToString();
	''' other paths only append, so earlier text can remain in front.
	''' </summary>
	Private strErrorMsg As String
	
	''' <summary>
	''' Holds -1 until a load or insert gives it a real key; LoadFromDB, CopyFromDB and Delete read
	''' a negative value as having no key.
	''' </summary>
	Private lSvcPreBillConID As Integer
	Private lPreBillID As Integer
	Private strContainerTypeNo As String
	Private lContainerCount As Integer
#End Region

#Region "类初始化函数"
	Public Sub New()
		MyBase.New()
		
		Call SetDefaultNew()
	End Sub
#End Region

#Region "设置数据库联结"
	''' <summary>
	''' Stores the service only when it reports a live connection; otherwise it returns False and
	''' keeps the previous G_objService, which every database method here uses.
	''' </summary>
	Public Function SetService(ByVal objSvc As SysServer) As Boolean
		If objSvc.DB_IsConnect = False Then Return False
		
		G_objService = objSvc
		
		Return True
	End Function
#End Region

#Region "属性定义"
	''' <summary>
	''' The setter writes the status directly without ChangeObjStatus, so a caller can force any
	''' state, for example sosModify to make SaveToDB issue an UPDATE.
	''' </summary>
	Public Property ObjStatus() As SysConst.SysObjStatusConstants
		Get
			Return lObjStatus
		End Get
		Set(ByVal Value As SysConst.SysObjStatusConstants)
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	Public ReadOnly Property ErrorMessage() As String
		Get
			Return strErrorMsg
		End Get
	End Property
	
	''' <summary>
	''' Unlike the data setters, this one does not call ChangeObjStatus, so pointing the object at
	''' another ID leaves the status as it was.
	''' </summary>
	Public Property SvcPreBillConID() As Integer
		Get
			Return lSvcPreBillConID
		End Get
		Set(ByVal Value As Integer)
			lSvcPreBillConID = Value
		End Set
	End Property
	
	Public Property PreBillID() As Integer
		Get
			Return lPreBillID
		End Get
		Set(ByVal Value As Integer)
			' Only a real change calls ChangeObjStatus; assigning the same value keeps a loaded
			' object at sosLoad, so SaveToDB writes nothing.
			If lPreBillID <> Value Then
				lPreBillID = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	
	Public Property ContainerTypeNo() As String
		Get
			Return strContainerTypeNo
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
			Return lContainerCount
		End Get
		Set(ByVal Value As Integer)
			If lContainerCount <> Value Then
				lContainerCount = Value
				Call ChangeObjStatus()
			End If
		End Set
	End Property
	
	
#End Region

#Region "公用函数部分"
	''' <summary>
	''' The key defaults to the object's own ID, which is -1 on a fresh object, so LoadFromDB() with
	''' no argument returns False at once. A missing row or any error goes to EH, which clears all
	''' fields back to sosNew.
	''' </summary>
	Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		
		If lKey < 0 Then lKey = lSvcPreBillConID
		If lKey < 0 Then Return False
		
		bResult = False
		If G_objService.DB_IsConnect Then
			If LoadDataFromDB(lKey) Then
				lSvcPreBillConID = lKey
				bResult = True
			Else
				GoTo EH
			End If
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		lObjStatus = SysConst.SysObjStatusConstants.sosLoad '修改后依然保存在内存
		
		Return bResult
EH: 
		Call ClearData(False)
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
		
	End Function
	
	''' <summary>
	''' Uses a row as a template for a new record: afterwards the ID is -1 and the status is sosNew,
	''' so the next SaveToDB inserts a copy.
	''' </summary>
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		Dim bResult As Boolean
		
		If lKey < 0 Then lKey = lSvcPreBillConID
		If lKey < 0 Then Return False
		
		' The same row is already held unchanged, so its fields are reused without a database
		' read. The ID becomes -1 as below, and SaveToDB sets the inserted ID.
		If lKey = lSvcPreBillConID And lObjStatus = SysConst.SysObjStatusConstants.sosLoad Then
			lSvcPreBillConID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sosNew
			Return True
		End If
		
		bResult = LoadFromDB(lKey)
		If bResult Then
			lSvcPreBillConID = -1
			lObjStatus = SysConst.SysObjStatusConstants.sosNew
			Return True
		Else
			Return False
		End If
		
	End Function
	
	Public Function SaveToDB() As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		Dim strSQL As String
		
		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
				Case SysConst.SysObjStatusConstants.sosNew
					
					'获取插入SQL语句
					strSQL = GetInsertSQL()
					lSvcPreBillConID = G_objService.DB_GetInsertID(strSQL, False)
					' A returned ID of 0 or less counts as a failed insert, and the ID field keeps
					' that returned value.
					If lSvcPreBillConID > 0 Then
						lObjStatus = SysConst.SysObjStatusConstants.sosLoad
						bResult = True
					Else
						strErrorMsg = "新增数据错误!"
						GoTo EH
					End If
					
				Case SysConst.SysObjStatusConstants.sosModify
					
					'获取更新SQL语句
					strSQL = GetUpdateSQL()
					
					If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
						lObjStatus = SysConst.SysObjStatusConstants.sosLoad
						bResult = True
					Else
						strErrorMsg = "更新数据错误!"
						GoTo EH
					End If
					
				Case SysConst.SysObjStatusConstants.sosLoad
					bResult = True
				Case Else
					strErrorMsg = "当前对象状态错误!"
					GoTo EH
			End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		Return bResult
EH: 
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
	End Function
	
	''' <summary>
	''' Deletes by the given key, which may differ from this object's ID, yet success clears this
	''' object's fields in every case; on failure the fields are kept.
	''' </summary>
	Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
		On Error GoTo EH
		
		If lKey < 0 Then lKey = lSvcPreBillConID
		If lKey < 0 Then
			Delete = False
			strErrorMsg = "请输入编号!"
			Exit Function
		End If
		
		Dim bResult As Boolean
		Dim strSQL As String
		
		bResult = False
		If G_objService.DB_IsConnect Then
			strSQL = "Delete From SvcPreBillCon Where SvcPreBillConID= " & lKey
			
			If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
				lObjStatus = SysConst.SysObjStatusConstants.sosNew
				bResult = True
			Else
				strErrorMsg = "删除数据错误!"
				GoTo EH
			End If
			bResult = True
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo EH
		End If
		
		Call ClearData(False)
		Return bResult
EH: 
		strErrorMsg = strErrorMsg & ErrorToString()
		
		Return False
	End Function
#End Region

#Region "私有函数部分"
	''' <summary>
	''' Returns False with the fields untouched when no row matches. Otherwise it copies the three
	''' columns through SB_MyVal and SB_MyTrim and closes the recordset.
	''' </summary>
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo EH
		
		Dim bResult As Boolean
		
		Dim oRs As ADODB.Recordset
		Dim strSQL As String
		
		strSQL = "Select * From SvcPreBillCon Where SvcPreBillConID = " & lKey
		
		oRs = G_objService.DB_ExecSelectSQL(strSQL, False)
		If oRs.EOF Then
			oRs.Close()
			bResult = False
			Exit Function
		End If
		
		bResult = True
		
		lPreBillID = G_objService.SB_MyVal(oRs.Fields("PreBillID").Value)
		
		strContainerTypeNo = G_objService.SB_MyTrim(oRs.Fields("ContainerTypeNo").Value)
		
		lContainerCount = G_objService.SB_MyVal(oRs.Fields("ContainerCount").Value)
		oRs.Close()
		
		Return bResult
EH: 
		
		strErrorMsg = strErrorMsg & ErrorToString()
		' Closes only a recordset that exists and is still open, so an error raised by the select
		' itself does not cause a second error here.
		If Not oRs Is Nothing AndAlso oRs.State <> ADODB.ObjectStateEnum.adStateClosed Then oRs.Close()
		
		Return False
		
	End Function
	
	
	''' <summary>
	''' Numbers are concatenated unquoted and the type number goes through SB_FormatSQLString inside
	''' single quotes. The WHERE clause uses the current ID, so that ID must be the stored row's
	''' key.
	''' </summary>
	Private Function GetUpdateSQL() As String
		Dim strSQL As String
		
		strSQL = "Update SvcPreBillCon Set "
		strSQL = strSQL & "PreBillID=" & lPreBillID & ","
		strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSQL = strSQL & "ContainerCount=" & lContainerCount & ""
		
		strSQL = strSQL & " Where SvcPreBillConID=" & lSvcPreBillConID
		
		Return strSQL
	End Function
	
	''' <summary>
	''' The ID column is left out; SaveToDB takes the new key from DB_GetInsertID.
	''' </summary>
	Private Function GetInsertSQL() As String
		Dim strSQL As String
		
		strSQL = "Insert Into SvcPreBillCon ("
		strSQL = strSQL & "PreBillID,"
		strSQL = strSQL & "ContainerTypeNo,"
		strSQL = strSQL & "ContainerCount"
		
		strSQL = strSQL & ") Values("
		strSQL = strSQL & lPreBillID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
		strSQL = strSQL & lContainerCount & ""
		
		strSQL = strSQL & ")"
		
		Return strSQL
	End Function
	
	''' <summary>
	''' Resets to the defaults the constructor uses: status sosNew, both IDs -1, an empty type and a
	''' zero count.
	''' </summary>
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
		
		lObjStatus = SysConst.SysObjStatusConstants.sosNew
		lSvcPreBillConID = -1
		lPreBillID = -1
		strContainerTypeNo = ""
		lContainerCount = 0
	End Sub
	
	Private Sub SetDefaultNew()
		
		Call ClearData()
	End Sub
	
	''' <summary>
	''' Only sosLoad changes, to sosModify; a new record stays sosNew so that it is still inserted
	''' rather than updated.
	''' </summary>
	Private Sub ChangeObjStatus()
		
		Select Case lObjStatus
			Case SysConst.SysObjStatusConstants.sosNoneExist
				'不存在，不必修改状态
			Case SysConst.SysObjStatusConstants.sosNew
				'新增状态不改变
			Case SysConst.SysObjStatusConstants.sosLoad
				lObjStatus = SysConst.SysObjStatusConstants.sosModify
			Case SysConst.SysObjStatusConstants.sosModify
				'修改状态不改变
		End Select
	End Sub
#End Region
End Class
