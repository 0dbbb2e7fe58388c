' Holds one row of the SysMonthSend table in private fields and moves it to and from the database
' through the G_objService handle, which SetService must set to a connected server before any
' load, save or delete. LoadFromDB reads a row through LoadDataFromDB and marks the object Normal.
' Property setters call ChangeObjStatus, so a real edit turns Normal into Changed. SaveToDB then
' uses GetInsertSQL for New objects and GetUpdateSQL for Changed ones, and does no database work
' for Normal ones. ClearData runs in the constructor and after failed loads and successful
' deletes, and returns every field to its default and the status to New.
Option Strict Off
Option Explicit On

Imports CalvoBex.SysConst
'基础类 SysMonthSend
''' <summary>
''' One row of the SysMonthSend table. The status tracks whether the row is new, edited or in sync,
''' which tells SaveToDB whether to insert, update or do nothing.
''' </summary>
Public Class SysMonthSend
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Drives SaveToDB's choice of insert, update or nothing. It is moved only by ClearData,
    ''' ChangeObjStatus, the ObjStatus setter and the load, save, copy and delete methods.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants        '该对象的状态
    ''' <summary>
    ''' Failure text. Each failing method appends to it rather than replacing it, and nothing in
    ''' this class resets it, so messages from earlier failures stay in front of newer ones.
    ''' </summary>
    Private strErrorMsg As String 


	''' <summary>
	''' Key of the row, where -1 means no row yet. It is set from DB_GetInsertID on insert and is
	''' used in the WHERE clause of updates, loads and deletes.
	''' </summary>
	Private lMonthSendID As Integer		 'SysMonthSend.MonthSendID:MonthSendID
	Private lSendType As Integer		 'SysMonthSend.SendType:群发类型
	Private lMonthGrpIdx As Integer		 'SysMonthSend.MonthGrpIdx:分组类型://人员集合
	Private strToPersonNo As String	 'SysMonthSend.ToPersonNo:群发给指定的人员
	Private strPrvAttSQL As String	 'SysMonthSend.PrvAttSQL:按照人员属性群发Sql
	Private lInnerMSGFlag As Integer		 'SysMonthSend.InnerMSGFlag:是否发送到系统消息
	Private lCargoMSNFlag As Integer		 'SysMonthSend.CargoMSNFlag:是否发送到车主助手
	Private strCargoMSNName As String	 'SysMonthSend.CargoMSNName:车主助手栏目
	Private lEmailFlag As Integer		 'SysMonthSend.EmailFlag:是否发送email
	Private strEmailName As String	 'SysMonthSend.EmailName:发件人
	Private lSMSFlag As Integer		 'SysMonthSend.SMSFlag:是否发送手机短信
	Private strSMSName As String	 'SysMonthSend.SMSName:发件人
	Private lFrequencyType As Integer		 'SysMonthSend.FrequencyType:发送的频率(如果只发送一次,选3,不做更新)
	Private lFrequencyDay As Integer		 'SysMonthSend.FrequencyDay:在FrequencyType选择每个月时有效
	Private strSendNote As String	 'SysMonthSend.SendNote:发送说明
	Private dtMakingDate As Date	 'SysMonthSend.MakingDate:制单日期
	Private strMakingPersonNo As String	 'SysMonthSend.MakingPersonNo:制单人
	Private dtLastExecDate As Date	 'SysMonthSend.LastExecDate:上次发送日期，新增一条需要计算出这个数据
	Private dtScheduleDate As Date	 'SysMonthSend.ScheduleDate:下次发送日期
	Private lValidFlag As Integer		 'SysMonthSend.ValidFlag:暂停操作
	Private lSysPrtFileID As Integer		 'SysMonthSend.SysPrtFileID:模板文件
	Private strSendTitle As String	 'SysMonthSend.SendTitle:发送标题
	Private strSendContent As String	 '发送内容

	Public Sub New()
		' Every new instance starts as a New object with default values, so a SaveToDB straight
		' after construction inserts.
		SetDefaultNew()
	End Sub

	'----对外部提供的服务----
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' The handle is kept only if it is connected; on False the G_objService held before is
        ' left as it was.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

	Public Property ObjStatus() As SysObjStatusConstants
		Get
			'返回该对象的状态(新增,修改,正常,锁定)
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As SysObjStatusConstants)
			' Setting the status directly bypasses ChangeObjStatus, so a caller can force an
			' insert (New) or make SaveToDB write nothing (Normal).
			If lObjStatus <> Value Then lObjStatus = Value
		End Set
	End Property

	Public ReadOnly Property ErrorMessage() As String
		Get
			'返回该对象的最近的错误信息
			ErrorMessage = strErrorMsg
		End Get
	End Property


	Public Property MonthSendID() As Integer
		Get
			MonthSendID = lMonthSendID
		End Get
		Set(ByVal Value As Integer)
			' Unlike the other setters this one does not call ChangeObjStatus. Changing only the
			' key on a Normal object leaves SaveToDB with nothing to write, and on a Changed
			' object the next update targets the new key.
			lMonthSendID = Value
		End Set
	End Property

	Public Property SendType() As Integer
		Get
			SendType = lSendType
		End Get
		Set(ByVal Value As Integer)
			' Each setter compares first, so assigning the value already held leaves a Normal
			' object Normal and causes no update.
			If lSendType <> Value Then
				lSendType = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MonthGrpIdx() As Integer
		Get
			MonthGrpIdx = lMonthGrpIdx
		End Get
		Set(ByVal Value As Integer)
			If lMonthGrpIdx <> Value Then
				lMonthGrpIdx = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ToPersonNo() As String
		Get
			ToPersonNo = strToPersonNo
		End Get
		Set(ByVal Value As String)
			If strToPersonNo <> Value Then
				strToPersonNo = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property PrvAttSQL() As String
		Get
			PrvAttSQL = strPrvAttSQL
		End Get
		Set(ByVal Value As String)
			If strPrvAttSQL <> Value Then
				strPrvAttSQL = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property InnerMSGFlag() As Integer
		Get
			InnerMSGFlag = lInnerMSGFlag
		End Get
		Set(ByVal Value As Integer)
			If lInnerMSGFlag <> Value Then
				lInnerMSGFlag = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoMSNFlag() As Integer
		Get
			CargoMSNFlag = lCargoMSNFlag
		End Get
		Set(ByVal Value As Integer)
			If lCargoMSNFlag <> Value Then
				lCargoMSNFlag = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property CargoMSNName() As String
		Get
			CargoMSNName = strCargoMSNName
		End Get
		Set(ByVal Value As String)
			If strCargoMSNName <> Value Then
				strCargoMSNName = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property EmailFlag() As Integer
		Get
			EmailFlag = lEmailFlag
		End Get
		Set(ByVal Value As Integer)
			If lEmailFlag <> Value Then
				lEmailFlag = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property EmailName() As String
		Get
			EmailName = strEmailName
		End Get
		Set(ByVal Value As String)
			If strEmailName <> Value Then
				strEmailName = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SMSFlag() As Integer
		Get
			SMSFlag = lSMSFlag
		End Get
		Set(ByVal Value As Integer)
			If lSMSFlag <> Value Then
				lSMSFlag = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SMSName() As String
		Get
			SMSName = strSMSName
		End Get
		Set(ByVal Value As String)
			If strSMSName <> Value Then
				strSMSName = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FrequencyType() As Integer
		Get
			FrequencyType = lFrequencyType
		End Get
		Set(ByVal Value As Integer)
			If lFrequencyType <> Value Then
				lFrequencyType = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property FrequencyDay() As Integer
		Get
			FrequencyDay = lFrequencyDay
		End Get
		Set(ByVal Value As Integer)
			If lFrequencyDay <> Value Then
				lFrequencyDay = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SendNote() As String
		Get
			SendNote = strSendNote
		End Get
		Set(ByVal Value As String)
			If strSendNote <> Value Then
				strSendNote = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingDate() As Date
		Get
			MakingDate = dtMakingDate
		End Get
		Set(ByVal Value As Date)
			' The comparison covers date and time, so assigning the same moment keeps the status
			' unchanged.
			If dtMakingDate <> Value Then
				dtMakingDate = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property MakingPersonNo() As String
		Get
			MakingPersonNo = strMakingPersonNo
		End Get
		Set(ByVal Value As String)
			If strMakingPersonNo <> Value Then
				strMakingPersonNo = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property LastExecDate() As Date
		Get
			LastExecDate = dtLastExecDate
		End Get
		Set(ByVal Value As Date)
			If dtLastExecDate <> Value Then
				dtLastExecDate = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ScheduleDate() As Date
		Get
			ScheduleDate = dtScheduleDate
		End Get
		Set(ByVal Value As Date)
			If dtScheduleDate <> Value Then
				dtScheduleDate = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property ValidFlag() As Integer
		Get
			ValidFlag = lValidFlag
		End Get
		Set(ByVal Value As Integer)
			If lValidFlag <> Value Then
				lValidFlag = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SysPrtFileID() As Integer
		Get
			SysPrtFileID = lSysPrtFileID
		End Get
		Set(ByVal Value As Integer)
			If lSysPrtFileID <> Value Then
				lSysPrtFileID = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SendTitle() As String
		Get
			SendTitle = strSendTitle
		End Get
		Set(ByVal Value As String)
			If strSendTitle <> Value Then
				strSendTitle = Value : ChangeObjStatus()
			End If
		End Set
	End Property

	Public Property SendContent() As String
		Get
			SendContent = strSendContent
		End Get
		Set(ByVal Value As String)
			If strSendContent <> Value Then
				strSendContent = Value : ChangeObjStatus()
			End If
		End Set
	End Property


	'根据ID从数据库中取数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in the steps below also lands at L1, which clears the object.
        On Error GoTo L1
        Dim bReturn As Boolean

        ' With no argument the current key is reloaded; e.g. lMonthSendID = 7 gives lKey = 7. If
        ' the key is still negative, as on a fresh object holding -1, the function returns False
        ' without touching the data or strErrorMsg.
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then Exit Function
        bReturn = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB does not set the key, so it is stored here only after the row was
                ' found.
                lMonthSendID = lKey : bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Freshly read data matches the database, so the object counts as unchanged.
        lObjStatus = SysObjStatusConstants.SysObjNormal
        LoadFromDB = bReturn
        Exit Function
L1:
        ' A failed load leaves no partial data. ClearData resets every field, sets the key to -1
        ' and the status to New, so a following SaveToDB would insert defaults rather than update.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lMonthSendID And lObjStatus = SysObjStatusConstants.SysObjNormal Then
            ' Dropping the key and marking New makes the next SaveToDB insert a copy. For example,
            ' an object loaded as row 12 becomes ID -1 and gets a new ID from DB_GetInsertID when
            ' saved.
            lMonthSendID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lMonthSendID = -1
            lObjStatus = SysObjStatusConstants.SysObjNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function


	'保存数据到数据库
	Public Function SaveToDB() As Boolean
		On Error GoTo L1

		Dim strSQL As String

		If G_objService.DB_IsConnect Then
			Select Case lObjStatus
                Case SysObjStatusConstants.SysObjNew
                    strSQL = GetInsertSQL()
                    ' The insert omits MonthSendID, so the new key comes back from DB_GetInsertID.
                    ' Any value of zero or below counts as failure, and that value still
                    ' overwrites lMonthSendID.
                    lMonthSendID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMonthSendID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' The update is keyed on lMonthSendID, so the object must hold the key of an
                ' existing row.
                Case SysObjStatusConstants.SysObjChanged
                    strSQL = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjNormal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so no SQL is run and success is
                ' reported.
                Case SysObjStatusConstants.SysObjNormal
                    SaveToDB = True
                ' Any other status, such as SysObjStatusNull, cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        ' On every failure path the status is left as it was, so calling SaveToDB again repeats
        ' the same insert or update.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String

        ' Same key rule as LoadFromDB: no argument means the current key, and a negative result is
        ' rejected with a message.
        If lKey < 0 Then lKey = lMonthSendID
        If lKey < 0 Then Delete = False : strErrorMsg = "请输入编号!" : Exit Function
        Delete = False

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SysMonthSend " & "Where MonthSendID= " & lKey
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

        ' This clears the object's own fields even when lKey named a different row than the one it
        ' holds. The status ends as New, so saving afterwards inserts defaults.
        ClearData(False)
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

	'----实现对外暴露的服务功能----
	
	'从数据库中取数据到各属性变量
	Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
		On Error GoTo L0

		Dim rsData As ADODB.Recordset

		' lKey is an Integer, so it is concatenated straight into the WHERE clause.
		rsData = G_objService.DB_ExecSelectSQL("Select * From SysMonthSend " & "Where MonthSendID = " & lKey, False)
		' When no row matches, the recordset is closed and False is returned without adding to
		' strErrorMsg.
		If rsData.EOF Then
			rsData.Close()
			LoadDataFromDB = False : Exit Function
		End If

		' This is set before the field reads so that a normal exit returns True. An error in a
		' read jumps to L0, which sets it back to False, and fields read before the error keep
		' their new values until LoadFromDB clears them.
		LoadDataFromDB = True

		' Each column goes through a G_objService helper before assignment: SB_MyVal for numbers,
		' SB_MyTrim for text and DB_MyDate for dates. MonthSendID is not read, because the caller
		' keeps the key.
		lSendType = G_objService.SB_MyVal(rsData.Fields("SendType").Value)
		lMonthGrpIdx = G_objService.SB_MyVal(rsData.Fields("MonthGrpIdx").Value)
		strToPersonNo = G_objService.SB_MyTrim(rsData.Fields("ToPersonNo").Value)
		strPrvAttSQL = G_objService.SB_MyTrim(rsData.Fields("PrvAttSQL").Value)
		lInnerMSGFlag = G_objService.SB_MyVal(rsData.Fields("InnerMSGFlag").Value)
		lCargoMSNFlag = G_objService.SB_MyVal(rsData.Fields("CargoMSNFlag").Value)
		strCargoMSNName = G_objService.SB_MyTrim(rsData.Fields("CargoMSNName").Value)
		lEmailFlag = G_objService.SB_MyVal(rsData.Fields("EmailFlag").Value)
		strEmailName = G_objService.SB_MyTrim(rsData.Fields("EmailName").Value)
		lSMSFlag = G_objService.SB_MyVal(rsData.Fields("SMSFlag").Value)
		strSMSName = G_objService.SB_MyTrim(rsData.Fields("SMSName").Value)
		lFrequencyType = G_objService.SB_MyVal(rsData.Fields("FrequencyType").Value)
		lFrequencyDay = G_objService.SB_MyVal(rsData.Fields("FrequencyDay").Value)
		strSendNote = G_objService.SB_MyTrim(rsData.Fields("SendNote").Value)
		dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
		strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
		dtLastExecDate = G_objService.DB_MyDate(rsData.Fields("LastExecDate").Value)
		dtScheduleDate = G_objService.DB_MyDate(rsData.Fields("ScheduleDate").Value)
		lValidFlag = G_objService.SB_MyVal(rsData.Fields("ValidFlag").Value)
		lSysPrtFileID = G_objService.SB_MyVal(rsData.Fields("SysPrtFileID").Value)
		strSendTitle = G_objService.SB_MyTrim(rsData.Fields("SendTitle").Value)
		strSendContent = G_objService.SB_MyTrim(rsData.Fields("SendContent").Value)
		rsData.Close()
		Exit Function

L0:
		strErrorMsg = strErrorMsg & ErrorToString()
		' The recordset is closed only if it was created and is still open, since the error may
		' come before it was opened or after it was closed.
		If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
		LoadDataFromDB = False
	End Function

	'生成更新字符串
	Private Function GetUpdateSQL() As String
		Dim strSQL As String

		' Numbers are written bare, text goes through SB_FormatSQLString inside single quotes, and
		' dates are quoted as yyyy-MM-dd HH:mm:ss. For example, lSendType = 2 adds SendType=2, and
		' a ScheduleDate of 1900-01-01 adds ScheduleDate='1900-01-01 00:00:00'.
		strSQL = "Update SysMonthSend Set "
		strSQL = strSQL & "SendType=" & lSendType & ","
		strSQL = strSQL & "MonthGrpIdx=" & lMonthGrpIdx & ","
		strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
		strSQL = strSQL & "PrvAttSQL='" & G_objService.SB_FormatSQLString(strPrvAttSQL) & "',"
		strSQL = strSQL & "InnerMSGFlag=" & lInnerMSGFlag & ","
		strSQL = strSQL & "CargoMSNFlag=" & lCargoMSNFlag & ","
		strSQL = strSQL & "CargoMSNName='" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
		strSQL = strSQL & "EmailFlag=" & lEmailFlag & ","
		strSQL = strSQL & "EmailName='" & G_objService.SB_FormatSQLString(strEmailName) & "',"
		strSQL = strSQL & "SMSFlag=" & lSMSFlag & ","
		strSQL = strSQL & "SMSName='" & G_objService.SB_FormatSQLString(strSMSName) & "',"
		strSQL = strSQL & "FrequencyType=" & lFrequencyType & ","
		strSQL = strSQL & "FrequencyDay=" & lFrequencyDay & ","
		strSQL = strSQL & "SendNote='" & G_objService.SB_FormatSQLString(strSendNote) & "',"
		strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "LastExecDate='" & Format(dtLastExecDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ScheduleDate='" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
		strSQL = strSQL & "SysPrtFileID=" & lSysPrtFileID & ","
		strSQL = strSQL & "SendTitle='" & G_objService.SB_FormatSQLString(strSendTitle) & "',"
		' The last SET item has no trailing comma, so adding a column after it means adding the
		' comma here.
		strSQL = strSQL & "SendContent='" & G_objService.SB_FormatSQLString(strSendContent) & "'"

		' The key itself is never updated; it only picks the row.
		strSQL = strSQL & " Where MonthSendID=" & lMonthSendID

		GetUpdateSQL = strSQL
	End Function


	'生成插入字符串
	Private Function GetInsertSQL() As String
		Dim strSQL As String

		' The 22 names below and the 22 values after Values( must stay in the same order.
		' MonthSendID is left out so the database supplies it.
		strSQL = "Insert Into SysMonthSend ("

		strSQL = strSQL & "SendType,"
		strSQL = strSQL & "MonthGrpIdx,"
		strSQL = strSQL & "ToPersonNo,"
		strSQL = strSQL & "PrvAttSQL,"
		strSQL = strSQL & "InnerMSGFlag,"
		strSQL = strSQL & "CargoMSNFlag,"
		strSQL = strSQL & "CargoMSNName,"
		strSQL = strSQL & "EmailFlag,"
		strSQL = strSQL & "EmailName,"
		strSQL = strSQL & "SMSFlag,"
		strSQL = strSQL & "SMSName,"
		strSQL = strSQL & "FrequencyType,"
		strSQL = strSQL & "FrequencyDay,"
		strSQL = strSQL & "SendNote,"
		strSQL = strSQL & "MakingDate,"
		strSQL = strSQL & "MakingPersonNo,"
		strSQL = strSQL & "LastExecDate,"
		strSQL = strSQL & "ScheduleDate,"
		strSQL = strSQL & "ValidFlag,"
		strSQL = strSQL & "SysPrtFileID,"
		strSQL = strSQL & "SendTitle,"
		' The last name and the last value carry no comma before the closing parenthesis.
		strSQL = strSQL & "SendContent"
		strSQL = strSQL & ") Values("

		strSQL = strSQL & lSendType & ","
		strSQL = strSQL & lMonthGrpIdx & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrvAttSQL) & "',"
		strSQL = strSQL & lInnerMSGFlag & ","
		strSQL = strSQL & lCargoMSNFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoMSNName) & "',"
		strSQL = strSQL & lEmailFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmailName) & "',"
		strSQL = strSQL & lSMSFlag & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSMSName) & "',"
		strSQL = strSQL & lFrequencyType & ","
		strSQL = strSQL & lFrequencyDay & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendNote) & "',"
		strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
		strSQL = strSQL & "'" & Format(dtLastExecDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & "'" & Format(dtScheduleDate, "yyyy-MM-dd HH:mm:ss") & "',"
		strSQL = strSQL & lValidFlag & ","
		strSQL = strSQL & lSysPrtFileID & ","
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendTitle) & "',"
		strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSendContent) & "'"
		strSQL = strSQL & ")"

		GetInsertSQL = strSQL
	End Function


    '--------------------
    '把所有的变量设置成初值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' ClearData also runs after failed loads and successful deletes, so those leave the object
        ' New with key -1.
        lObjStatus = SysObjStatusConstants.SysObjNew

        lMonthSendID = -1
        lSendType = 0
        ' MonthGrpIdx and SysPrtFileID start at -1, the same marker used for the key. The other
        ' numbers start at 0, except the flags set to 1 below.
        lMonthGrpIdx = -1
        strToPersonNo = ""
        strPrvAttSQL = ""
        lInnerMSGFlag = 1
        lCargoMSNFlag = 0
        strCargoMSNName = ""
        lEmailFlag = 0
        strEmailName = ""
        lSMSFlag = 0
        strSMSName = ""
        lFrequencyType = 3
        lFrequencyDay = 0
        strSendNote = ""
        ' Option Strict Off lets this string be converted to a Date at run time. All three dates
        ' start at this value, so an unset date is saved as 1900-01-01 00:00:00.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLastExecDate = "1900-01-01"
        dtScheduleDate = "1900-01-01"
        lValidFlag = 1
        lSysPrtFileID = -1
        strSendTitle = ""
        strSendContent = ""

    End Sub

	'把所有的变量设置成初值
	Private Sub SetDefaultNew()
		'设置为新增状态
		ClearData()

	End Sub

	'当该对象的变量被修改时,改变该对象的状态
	Private Sub ChangeObjStatus()
		' Only Normal moves to Changed. New stays New, so edits made before the first save still
		' lead to an insert, and a Changed object stays Changed.
		Select Case lObjStatus
            Case SysObjStatusConstants.SysObjNew, SysObjStatusConstants.SysObjChanged
                'Do nothing
            Case SysObjStatusConstants.SysObjNormal
                lObjStatus = SysObjStatusConstants.SysObjChanged
            ' SysObjStatusNull is left as it is, so SaveToDB still refuses such an object.
            Case SysObjStatusConstants.SysObjStatusNull
                'Do nothing
        End Select
    End Sub


End Class
