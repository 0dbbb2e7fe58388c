' Holds one row of the MyJobDtl table in private fields and moves it to and from the database
' through G_objService, which SetService assigns. LoadFromDB, SaveToDB and Delete each check that
' service for a live connection before running SQL. A status field drives persistence. The
' constructor and ClearData set it to Null with ID -1, and a successful load or save sets it to
' New. Property setters then move New to Changed through ChangeObjStatus, and SaveToDB reads the
' status to choose between an INSERT, an UPDATE or no statement. Failures return False and leave
' their text in strErrorMsg, which callers read through ErrorMessage.
Option Strict Off
Option Explicit On

Imports CalvoBex

Public Class MyJobDtl
	
	''' <summary>
	''' SaveToDB reads this state. Null is set by ClearData and the copy path, New by a successful
	''' load or save, and Changed by the property setters. Any other value, Deleted included, makes
	''' SaveToDB fail.
	''' </summary>
	Private lObjStatus As SysConst.SysObjStatusConstants
	''' <summary>
	''' Known failures overwrite this with a fixed message, and each ErrorHandler then appends
	''' ErrorToString(). A path that fails without setting a message, such as a missing row in
	''' LoadFromDB, appends to whatever text an earlier call left here.
	''' </summary>
	Private strErrorMsg As String
	
	'对象属性
	Private lJobDtlID As Integer
	''' <summary>
	''' These fields match the table columns one to one. LoadDataFromDB, GetUpdateSQL, GetInsertSQL
	''' and ClearData each list them, so a new column has to be added in all four.
	''' </summary>
	Private lJobID As Integer 
	Private lJobDtlType As Integer 
	Private lSubUrgenType As Integer 
	Private strDescQuestion As String 
	Private strDescAnswer As String 
	Private strDescNote As String 
	Private strDtlMKPersonNo As String 
	Private dtDtlMKDate As Date 
	Private lDtlOverFlag As Integer 
	Private dtDtlOverDate As Date 
	Private strDtlOverPersonNo As String 
	
	''' <summary>
	''' A fresh object goes through ClearData, so it starts with status Null and ID -1, and its
	''' first SaveToDB performs an insert.
	''' </summary>
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	'对象操作
  '--------------------------------------------------------------------------------------------------
  '  名称:	SetService
  '  功能:	设置工作类拥有的访问数据库的外连通道的对象.
  '  参数: 
  '      objSvc : 服务器对象    
  '  返回:  TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
  Public Function SetService(ByVal objSvc As SysServer) As Boolean

    ' The service is kept only when it is already connected. On False, any G_objService assigned
    ' earlier stays in place.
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
			' This setter writes the field directly without ChangeObjStatus, so callers can force
			' any state, including Deleted, which SaveToDB then rejects.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	
	ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	Public Property JobDtlID() As Integer
		Get
			JobDtlID = lJobDtlID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters, changing the key does not call ChangeObjStatus, so
			' pointing the object at another ID leaves its status alone. LoadFromDB, CopyFromDB
			' and Delete fall back to this value when they are given no key.
			lJobDtlID = Value
		End Set
	End Property
	
	Public Property JobID() As Integer
		Get
			JobID = lJobID
		End Get
		Set(ByVal Value As Integer)
			If lJobID <> Value Then
				lJobID = Value
				' Only a real change calls ChangeObjStatus. Assigning the same value again keeps a
				' loaded object in New, and SaveToDB then issues no UPDATE.
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property JobDtlType() As Integer
		Get
			JobDtlType = lJobDtlType
		End Get
		Set(ByVal Value As Integer)
			If lJobDtlType <> Value Then
				lJobDtlType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property SubUrgenType() As Integer
		Get
			SubUrgenType = lSubUrgenType
		End Get
		Set(ByVal Value As Integer)
			If lSubUrgenType <> Value Then
				lSubUrgenType = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DescQuestion() As String
		Get
			DescQuestion = strDescQuestion
		End Get
		Set(ByVal Value As String)
			' VB string comparison treats Nothing and "" as equal, so setting Nothing over an
			' empty field counts as no change and leaves the status as it was.
			If strDescQuestion <> Value Then
				strDescQuestion = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DescAnswer() As String
		Get
			DescAnswer = strDescAnswer
		End Get
		Set(ByVal Value As String)
			If strDescAnswer <> Value Then
				strDescAnswer = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DescNote() As String
		Get
			DescNote = strDescNote
		End Get
		Set(ByVal Value As String)
			If strDescNote <> Value Then
				strDescNote = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlMKPersonNo() As String
		Get
			DtlMKPersonNo = strDtlMKPersonNo
		End Get
		Set(ByVal Value As String)
			If strDtlMKPersonNo <> Value Then
				strDtlMKPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlMKDate() As Date
		Get
			DtlMKDate = dtDtlMKDate
		End Get
		Set(ByVal Value As Date)
			If dtDtlMKDate <> Value Then
				dtDtlMKDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverFlag() As Integer
		Get
			DtlOverFlag = lDtlOverFlag
		End Get
		Set(ByVal Value As Integer)
			If lDtlOverFlag <> Value Then
				lDtlOverFlag = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverDate() As Date
		Get
			DtlOverDate = dtDtlOverDate
		End Get
		Set(ByVal Value As Date)
			If dtDtlOverDate <> Value Then
				dtDtlOverDate = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
	Public Property DtlOverPersonNo() As String
		Get
			DtlOverPersonNo = strDtlOverPersonNo
		End Get
		Set(ByVal Value As String)
			If strDtlOverPersonNo <> Value Then
				strDtlOverPersonNo = Value
				ChangeObjStatus()
			End If
		End Set
	End Property
	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Function LoadFromDB
  '  功能:	从数据库中读取数据.
  '  参数: 
  '       lKey: 查询Key
  '  返回:	 TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
  Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
    On Error GoTo ErrorHandler

  Dim bResult As Boolean

    ' A negative argument, which is the default -1, means the current key is reused. If that key
    ' is also negative, as it is after ClearData, the call fails at once without touching
    ' strErrorMsg or the fields.
    If lKey < 0 Then lKey = lJobDtlID
    If lKey < 0 Then
      LoadFromDB = False
      Exit Function
    End If

    bResult = False

		If G_objService.DB_IsConnect Then
			' When the row is missing, LoadDataFromDB sets no message, so the handler below only
			' adds ErrorToString() to the existing text.
			If LoadDataFromDB(lKey) Then
        ' With Option Strict Off, the Long key narrows to Integer here. A key beyond the Integer
        ' range overflows and lands in ErrorHandler, which clears the data that was just read.
        lJobDtlID = lKey
        bResult = True
      Else
        GoTo ErrorHandler
	    End If
	  Else
      strErrorMsg = "没有数据库联结!"
      GoTo ErrorHandler
 	  End If

    LoadFromDB = bResult
    ' The status is set only after success. The fields were filled directly, bypassing the
    ' setters, so it would otherwise keep the value it had before the load.
    lObjStatus = SysConst.SysObjStatusConstants.sysObjNew '将对象状态设置为卷入状态
    Exit Function

ErrorHandler:
    ' A failed load leaves the object blank, with ID -1 and status Null, so it never keeps a
    ' partly read row.
    Call ClearData()  '初始化数值
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
  
  End Function
  
  '--------------------------------------------------------------------------------------------------
  '  名称:	Function CopyFromDB
  '  功能:	从数据库中读取数据，准备增加数据(copy).
  '  参数: 
  '       lKey: 查询Key
  '  返回:	 TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
	Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean

    If lKey < 0 Then lKey = lJobDtlID
    If lKey < 0 Then
      CopyFromDB = False
      Exit Function
    End If
  
    ' If this key is already loaded and unedited, the reload is skipped. As on the reload path,
    ' the ID is reset to -1 and the status to Null, so the next SaveToDB inserts a new row.
    If lKey = lJobDtlID And lObjStatus = SysConst.SysObjStatusConstants.sysObjNew Then
      lJobDtlID = -1
      lObjStatus = SysConst.SysObjStatusConstants.sysObjNull
      CopyFromDB = True
    Else
      ' When LoadFromDB fails it has already run ClearData, so the object ends with ID -1 and
      ' status Null on that path too.
      CopyFromDB = LoadFromDB(lKey)  '调用读方法
      If CopyFromDB = True Then   '如果读成功，准备插入数据
        lJobDtlID = -1
        lObjStatus = SysConst.SysObjStatusConstants.sysObjNull
      End If
    End If

	End Function

  '--------------------------------------------------------------------------------------------------
  '  名称:	Function SaveToDB
  '  功能:	保存数据至数据库.
  '  返回:	 TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
	Public Function SaveToDB() As Boolean
    On Error GoTo ErrorHandler

  Dim bResult As Boolean
  Dim strSql As String

    If G_objService.DB_IsConnect Then
      ' Example: right after LoadFromDB the status is New, so this call returns True with no SQL.
      ' Setting DescNote turns it to Changed and an UPDATE runs. After ClearData or CopyFromDB it
      ' is Null and an INSERT runs.
      Select Case lObjStatus
      Case SysConst.SysObjStatusConstants.sysObjNull
        strSql = GetInsertSQL
        
        ' The returned value becomes the key. A value of 0 or less counts as failure, and because
        ' the status stays Null, calling SaveToDB again attempts the insert again.
        lJobDtlID = G_objService.DB_GetInsertID(strSql, False) '新增纪录到数据表
        
        If lJobDtlID > 0 Then
          lObjStatus = SysConst.SysObjStatusConstants.sysObjNew
          bResult = True
        Else
          strErrorMsg = "新增数据错误!"
          GoTo ErrorHandler
        End If
        
      Case SysConst.SysObjStatusConstants.sysObjChanged
        strSql = GetUpdateSQL
        
        If G_objService.DB_ExecUpdateSQL(strSql, False) Then   '更新纪录修改
          ' The status goes back to New, so a second SaveToDB without further edits sends nothing.
          lObjStatus = SysConst.SysObjStatusConstants.sysObjNew
          bResult = True
        Else
          strErrorMsg = "更新数据错误!"
          GoTo ErrorHandler
        End If
      
      Case SysConst.SysObjStatusConstants.sysObjNew
        bResult = True
        
      ' This is reached for Deleted or any other value. In the class, only the ObjStatus setter
      ' can produce Deleted.
      Case Else
        strErrorMsg = "当前对象状态错误!"
        GoTo ErrorHandler
      
      End Select
      
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo ErrorHandler
    
    End If
    
 	  ' Every path that reaches this line has set bResult to True.
 	  SaveToDB = bResult
    Exit Function

ErrorHandler:
    strErrorMsg = strErrorMsg & ErrorToString()
    SaveToDB = False

	End Function

  '--------------------------------------------------------------------------------------------------
  '  名称:	Function Delete
  '  功能:	从数据库中删除一笔纪录.
  '  参数: 
  '       lKey: 删除Key
  '  返回:	 TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
  Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
    On Error GoTo ErrorHandler

  Dim bResult As Boolean

    ' Without a key, the object's own ID is used. An ID of -1 left by ClearData gives the only
    ' early failure in this class that sets a message before returning.
    If lKey < 0 Then
      lKey = lJobDtlID
      If lKey < 0 Then
        Delete = False
        strErrorMsg = "请输入编号!"
        Exit Function
      End If
    End If

    bResult = False

    If G_objService.DB_IsConnect Then
      Dim strSql As String
      
      strSql = "Delete From MyJobDtl "
			' The key goes into the statement as a plain number. Success depends only on
			' DB_ExecUpdateSQL's result, and no check is made that a row with this key existed.
			strSql = strSql & "Where JobDtlID= " & lKey
			
      If G_objService.DB_ExecUpdateSQL(strSql, False) Then
        ' Deleting some other key leaves this object's fields and status untouched.
        If lKey = lJobDtlID Then lObjStatus = SysConst.SysObjStatusConstants.sysObjNull
        bResult = True
      Else
        strErrorMsg = "删除数据错误!"
        GoTo ErrorHandler
      End If

      bResult = True
      
   	Else
      strErrorMsg = "没有数据库联结!"
      GoTo ErrorHandler
    
     End If
     
    ' ClearData runs only when lKey named the row held here, and its Null status overrides the
    ' one just set.
    If lKey = lJobDtlID Then Call ClearData()
    Delete = bResult
    Exit Function

ErrorHandler:
  	' Unlike LoadFromDB, a failed delete keeps the object's data and status.
  	strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
	
  End Function

  '--------------------------------------------------------------------------------------------------
  '  名称:	Function LoadDataFromDB
  '  功能:	从数据库中读取数据,不同数据库有不同的读取方法.
  '  参数: 
  '       lKey: 查询Key
  '  返回:	 TRUE　或 FALSE
  '--------------------------------------------------------------------------------------------------
	Private Function LoadDataFromDB(lKey As Long) As Boolean
    On Error GoTo ErrorHandler

  Dim rsTemp As ADODB.Recordset
  Dim strSql As String
  Dim bResult As Boolean

    ' Only the current row of the result is read into the fields.
    strSql = "Select * From MyJobDtl Where JobDtlID = " & lKey
		rsTemp = G_objService.DB_ExecSelectSQL(strSql, False)
		
		' An empty result closes the recordset and returns False without setting any message.
		If rsTemp.EOF Then
      LoadDataFromDB = False
      rsTemp.Close()
      Exit Function
    Else
      bResult = True
    End If
    
    ' Values go straight into the backing fields and skip the setters, so ChangeObjStatus does not
    ' run. Each column passes through the G_objService helper used for its type.
    lJobID = G_objService.SB_MyVal(rsTemp.Fields("JobID").Value)  'Integer 
    lJobDtlType = G_objService.SB_MyVal(rsTemp.Fields("JobDtlType").Value)  'Integer 
    lSubUrgenType = G_objService.SB_MyVal(rsTemp.Fields("SubUrgenType").Value)  'Integer 
    strDescQuestion = G_objService.SB_MyTrim(rsTemp.Fields("DescQuestion").Value)  'String 
    strDescAnswer = G_objService.SB_MyTrim(rsTemp.Fields("DescAnswer").Value)  'String 
    strDescNote = G_objService.SB_MyTrim(rsTemp.Fields("DescNote").Value)  'String 
    strDtlMKPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("DtlMKPersonNo").Value)  'String 
    dtDtlMKDate = G_objService.DB_MyDate(rsTemp.Fields("DtlMKDate").Value)  'Date 
    lDtlOverFlag = G_objService.SB_MyVal(rsTemp.Fields("DtlOverFlag").Value)  'Integer 
    dtDtlOverDate = G_objService.DB_MyDate(rsTemp.Fields("DtlOverDate").Value)  'Date 
    strDtlOverPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("DtlOverPersonNo").Value)  'String 
    rsTemp.Close()
    
		LoadDataFromDB = bResult
		Exit Function
		
ErrorHandler:
    strErrorMsg = strErrorMsg & ErrorToString()
    ' The recordset is still Nothing if the select itself raised, which is why it is checked
    ' before closing.
    If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
    LoadDataFromDB = False
		
 	End Function
 	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Function GetUpdateSQL
  '  功能:	获取更新SQL语句.
  '  返回:	 SQL语句
  '--------------------------------------------------------------------------------------------------
	Private Function GetUpdateSQL() As String
	
  Dim strResultSQL As String
	
    ' Integers go in unquoted, and strings pass through SB_FormatSQLString inside single quotes.
    ' Dates are written as yyyy-MM-dd HH:mm:ss, so a cleared DtlMKDate becomes
    ' DtlMKDate='1900-01-01 00:00:00'.
    strResultSQL = "Update MyJobDtl Set "
		strResultSQL = strResultSQL & "JobID=" & lJobID & ","
		strResultSQL = strResultSQL & "JobDtlType=" & lJobDtlType & ","
		strResultSQL = strResultSQL & "SubUrgenType=" & lSubUrgenType & ","
		strResultSQL = strResultSQL & "DescQuestion='" & G_objService.SB_FormatSQLString(strDescQuestion) & "',"
		strResultSQL = strResultSQL & "DescAnswer='" & G_objService.SB_FormatSQLString(strDescAnswer) & "',"
		strResultSQL = strResultSQL & "DescNote='" & G_objService.SB_FormatSQLString(strDescNote) & "',"
		strResultSQL = strResultSQL & "DtlMKPersonNo='" & G_objService.SB_FormatSQLString(strDtlMKPersonNo) & "',"
		strResultSQL = strResultSQL & "DtlMKDate='" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strResultSQL = strResultSQL & "DtlOverFlag=" & lDtlOverFlag & ","
		strResultSQL = strResultSQL & "DtlOverDate='" & Format(dtDtlOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strResultSQL = strResultSQL & "DtlOverPersonNo='" & G_objService.SB_FormatSQLString(strDtlOverPersonNo) & "'"
		' Every column is rewritten, not only the edited ones. The row is chosen by lJobDtlID,
		' which never appears in the SET list.
		strResultSQL = strResultSQL & " Where JobDtlID=" & lJobDtlID
		
    GetUpdateSQL = strResultSQL
    
 	End Function
 	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Function GetInsertSQL
  '  功能:	获取插入SQL语句
  '  返回:	 SQL语句
  '--------------------------------------------------------------------------------------------------
	Private Function GetInsertSQL() As String
	
  Dim strResultSQL As String
  
    ' JobDtlID is left out of the column list, because SaveToDB takes the key from DB_GetInsertID.
    ' The eleven names here and the eleven values below must stay in the same order.
    strResultSQL = "Insert Into MyJobDtl ("
    strResultSQL = strResultSQL & "JobID,"
    strResultSQL = strResultSQL & "JobDtlType,"
    strResultSQL = strResultSQL & "SubUrgenType,"
    strResultSQL = strResultSQL & "DescQuestion,"
    strResultSQL = strResultSQL & "DescAnswer,"
    strResultSQL = strResultSQL & "DescNote,"
    strResultSQL = strResultSQL & "DtlMKPersonNo,"
    strResultSQL = strResultSQL & "DtlMKDate,"
    strResultSQL = strResultSQL & "DtlOverFlag,"
    strResultSQL = strResultSQL & "DtlOverDate,"
    strResultSQL = strResultSQL & "DtlOverPersonNo"
    strResultSQL = strResultSQL & ") Values("
		' Example: JobID 5, JobDtlType 2 and SubUrgenType 0 start the value list as
		' Values(5,2,0,'...
		strResultSQL = strResultSQL & lJobID & ","
		strResultSQL = strResultSQL & lJobDtlType & ","
		strResultSQL = strResultSQL & lSubUrgenType & ","
		strResultSQL = strResultSQL & "'" & G_objService.SB_FormatSQLString(strDescQuestion) & "',"
		strResultSQL = strResultSQL & "'" & G_objService.SB_FormatSQLString(strDescAnswer) & "',"
		strResultSQL = strResultSQL & "'" & G_objService.SB_FormatSQLString(strDescNote) & "',"
		strResultSQL = strResultSQL & "'" & G_objService.SB_FormatSQLString(strDtlMKPersonNo) & "',"
		strResultSQL = strResultSQL & "'" & Format(dtDtlMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strResultSQL = strResultSQL & lDtlOverFlag & ","
		strResultSQL = strResultSQL & "'" & Format(dtDtlOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strResultSQL = strResultSQL & "'" & G_objService.SB_FormatSQLString(strDtlOverPersonNo) & "'"
    strResultSQL = strResultSQL & ")"
    
    GetInsertSQL = strResultSQL
    
 	End Function
 	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Sub ClearData
  '  功能:	将各变量清空
  '--------------------------------------------------------------------------------------------------
	Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
	
		' Status Null makes the next SaveToDB insert. strErrorMsg is not touched, so ErrorMessage
		' keeps its text across a clear.
		lObjStatus = SysConst.SysObjStatusConstants.sysObjNull
		lJobDtlID = -1
		lJobID = -1
		lJobDtlType = 0
		lSubUrgenType = 0
		strDescQuestion = ""
		strDescAnswer = ""
		strDescNote = ""
		strDtlMKPersonNo = ""
		' 1900-01-01 serves as the blank date, and the SQL builders write it as '1900-01-01
		' 00:00:00'.
		dtDtlMKDate = CDate("1900-01-01")
		lDtlOverFlag = 0
		dtDtlOverDate = CDate("1900-01-01")
		strDtlOverPersonNo = ""
		
	End Sub
	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Sub SetDefaultNew
  '  功能:	设置对象状态为新增状态
  '--------------------------------------------------------------------------------------------------
  Private Sub SetDefaultNew()
    Call ClearData()  '初始化数值
  End Sub
	
  '--------------------------------------------------------------------------------------------------
  '  名称:	Sub ChangeObjStatus
  '  功能:	改变对象状态到已修改
  '--------------------------------------------------------------------------------------------------
	Private Sub ChangeObjStatus()

  Dim lStatus As SysConst.SysObjStatusConstants

    ' Only New moves to Changed. Null stays Null because its INSERT already writes every field,
    ' Changed is already marked, and Deleted stays so that SaveToDB keeps refusing it.
    Select Case lObjStatus
    Case SysConst.SysObjStatusConstants.sysObjNull
      '对象为空不变
    Case SysConst.SysObjStatusConstants.sysObjChanged
      '对象为已改变状态，不变
    Case SysConst.SysObjStatusConstants.sysObjNew
      '新增状态改变为已改变状态
      lObjStatus = SysConst.SysObjStatusConstants.sysObjChanged
    Case SysConst.SysObjStatusConstants.sysObjDeleted
     	'强制不允许修改
    End Select

  End Sub

End Class
