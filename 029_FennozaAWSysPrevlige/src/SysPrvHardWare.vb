' Maps one SysPrvHardWare row, keyed by HardWareID, onto an object holding a type, a code, two
' flags, two person numbers, a making date and a note, and tracks whether that object is new,
' loaded or edited. SetService supplies the g_objService connection that LoadFromDB, SaveToDB and
' Delete run their SQL through. A load fills the fields via LoadDataFromDB and sets the status to
' Object. Tracked setters switch the status to ObjectModified via ChangeObjStatus, and SaveToDB
' then sends an insert or an update built from all the fields. ClearData resets the values and
' status; it runs on construction, after a failed load and after a delete.
Option Strict Off
Option Explicit On 
Imports ADODB

Public Class SysPrvHardWare
	Inherits CalvoBex.SysBaseCargo
	
	'本地属性：
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The shown code only appends to this text and never resets it, so it can hold messages from
    ''' earlier failed calls.
    ''' </summary>
    Private strErrorMsg As String
	
    ''' <summary>
    ''' A value of -1 marks an object with no row. Its setter leaves the status alone, so assigning
    ''' only the key changes nothing in the database on save.
    ''' </summary>
    Private lHardWareID As Integer
    Private lHardWareType As Integer
    Private strHardWareCode As String
    Private lValidFlag As Integer
    Private strHWPersonNo As String
    Private lCertFlag As Integer
    Private strMakingPersonNo As String
    ''' <summary>
    ''' ClearData sets this to 1900-01-01, and SaveToDB writes that value like any other date.
    ''' </summary>
    Private dtMakingDate As Date
    Private strHardWareNote As String
	
	
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Keeps the server only when it reports a connection; otherwise it returns False and keeps the
	''' previous g_objService.
	''' </summary>
	Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
		If objSvc.DB_IsConnect Then
			g_objService = objSvc
			SetService = True
		Else
			SetService = False
		End If
	End Function
	'-----------------------------------------------------------------------------------------
	' 属性：ObjStatus
	' 说明：对象状态
	'-----------------------------------------------------------------------------------------
	Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
		Get
			ObjStatus = lObjStatus
		End Get
		Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
			' Assigns the status as given, bypassing ChangeObjStatus.
			If lObjStatus <> Value Then
				lObjStatus = Value
			End If
		End Set
	End Property
	'-----------------------------------------------------------------------------------------
	' 属性：ErrorMessage
	' 说明：取得对象的错误信息
	'-----------------------------------------------------------------------------------------
	Public ReadOnly Property ErrorMessage() As String
		Get
			ErrorMessage = strErrorMsg
		End Get
	End Property
	
	' --------- 属性  ------------
	' -------- HardWareID 属性  ---------
	Public Property HardWareID() As Integer
		Get
			HardWareID = lHardWareID
		End Get
		Set(ByVal Value As Integer)
			lHardWareID = Value
		End Set
	End Property
    ' --------- 属性  ------------
    ' -------- HardWareType 属性  ---------
    Public Property HardWareType() As Integer
        Get
            HardWareType = lHardWareType
        End Get
        Set(ByVal Value As Integer)
            ' Tracked setters flag a change only when the value actually differs, so writing the
            ' same value back does not cause an update.
            If lHardWareType <> Value Then
                lHardWareType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- HardWareCode 属性  ---------
    Public Property HardWareCode() As String
        Get
            HardWareCode = strHardWareCode
        End Get
        Set(ByVal Value As String)
            If strHardWareCode <> Value Then
                strHardWareCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- ValidFlag 属性  ---------
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- HWPersonNo 属性  ---------
    Public Property HWPersonNo() As String
        Get
            HWPersonNo = strHWPersonNo
        End Get
        Set(ByVal Value As String)
            If strHWPersonNo <> Value Then
                strHWPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- CertFlag 属性  ---------
    Public Property CertFlag() As Integer
        Get
            CertFlag = lCertFlag
        End Get
        Set(ByVal Value As Integer)
            If lCertFlag <> Value Then
                lCertFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- MakingPersonNo 属性  ---------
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
    ' --------- 属性  ------------
    ' -------- MakingDate 属性  ---------
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Dates are compared by exact value, so a difference only in the time of day still
            ' counts as a change.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- HardWareNote 属性  ---------
    Public Property HardWareNote() As String
        Get
            HardWareNote = strHardWareNote
        End Get
        Set(ByVal Value As String)
            If strHardWareNote <> Value Then
                strHardWareNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-----------------------------------------------------------------------------------------
    ' 方法：LoadFromDb
    ' 说明：装入单一记录
    '-----------------------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Every failure below reaches LabErr, which clears the object and returns False.
        On Error GoTo LabErr


        ' A default or negative key falls back to HardWareID. If that is still negative, the
        ' function returns False silently, with no error text and no clearing.
        If lKey < 0 Then lKey = lHardWareID
        If lKey < 0 Then Exit Function


        LoadFromDB = False
        If g_objService.DB_IsConnect Then
            ' A missing row is handled like any other failure, via the error label.
            If Not LoadDataFromDB(lKey) Then GoTo LabErr
            ' The key column is not read from the row, so the ID is set from the key that was
            ' asked for.
            lHardWareID = lKey '保存以便更新

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LabErr
        End If

        ' Only successful loads reach this line.
        lObjStatus = g_stt_Object


        Exit Function

LabErr:
        ' A failed load leaves an empty New object with ID -1.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()


    End Function
	'-----------------------------------------------------------------------------------------
	' 方法：CopyFromDb
	' 说明：复制一个存盘的但未载入的对象
	'-----------------------------------------------------------------------------------------
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' On success the loaded values remain with ID -1 and status New, so the next save inserts
		' a duplicate row under a new key. An unchanged object that already holds this key skips
		' the database; any other case loads the row first.
		If lKey < 0 Then lKey = lHardWareID
		
		If lKey < 0 Then
			CopyFromDB = False
		Else
			' Only an unmodified loaded object takes this shortcut, and as on the reload path its
			' ID is dropped. An ObjectModified object is reloaded instead, losing its edits.
			If lKey = lHardWareID And lObjStatus = g_stt_Object Then
				'已载入
				lHardWareID = -1
				lObjStatus = g_stt_New
				CopyFromDB = True
			Else
				If LoadFromDB(lKey) Then
					lHardWareID = -1
					lObjStatus = g_stt_New
					CopyFromDB = True
				Else
					' LoadFromDB has already cleared the object and recorded its error.
					CopyFromDB = False
				End If
			End If
		End If
	End Function
	
	'-----------------------------------------------------------------------------------------
	' 方法：SaveToDB
	' 说明：存盘
	'-----------------------------------------------------------------------------------------
	Public Function SaveToDB() As Boolean
		On Error GoTo LabErr
		
		Dim sqlTMP As String
		
		If g_objService.DB_IsConnect Then
			' New inserts, ObjectModified updates, Object returns True without writing, and any
			' other status fails with the state error.
			Select Case lObjStatus
				Case g_stt_New
                    sqlTMP = GetInsertSQL()
                    ' The insert statement goes to DB_GetInsertID, and its result becomes
                    ' HardWareID. A result of zero or less is treated as failure and leaves status
                    ' New.
                    lHardWareID = g_objService.DB_GetInsertID(sqlTMP)
                    If lHardWareID > 0 Then
                        lObjStatus = g_stt_Object
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LabErr
                    End If
				Case g_stt_ObjectModified
					sqlTMP = GetUpdateSQL()
                    ' On failure the status stays ObjectModified, so the next SaveToDB tries the
                    ' update again.
                    If g_objService.DB_ExecUpdateSQL(sqlTMP) Then
                        lObjStatus = g_stt_Object
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LabErr
                    End If
                Case g_stt_Object
                    SaveToDB = True
                    Exit Function
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LabErr
            End Select
		Else
			strErrorMsg = "没有数据库联结!"
			GoTo LabErr
		End If
		
' Reached only by GoTo, so the function returns False here.
LabErr: 
		strErrorMsg = strErrorMsg & ErrorToString()
	End Function
	
	'-----------------------------------------------------------------------------------------
    ' 方法：Delete
    ' 说明：删除数据库内一记录
    '-----------------------------------------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo LabErr

        Dim sqlTMP As String

        ' Deletes by the given key or by HardWareID. A successful delete clears this object even
        ' when the key named another row.
        If lKey < 0 Then lKey = lHardWareID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If g_objService.DB_IsConnect Then
            sqlTMP = "Delete From SysPrvHardWare Where HardWareID= " & lKey

            ' If the delete fails, control skips ClearData and the object keeps its fields and
            ' status.
            If g_objService.DB_ExecUpdateSQL(sqlTMP) Then
                lObjStatus = g_stt_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo LabErr
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LabErr
        End If

        ' A successful delete leaves an empty New object with ID -1.
        ClearData()
        Exit Function

LabErr:
        strErrorMsg = strErrorMsg & ErrorToString()
    End Function
	
	'-----------------------------------------------------------------------------------------
    ' 私有函数：LoadDataFromDB
    ' 说明：从数据库中装入一个纪录
    '-----------------------------------------------------------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo LabErr

        Dim rsTMP As Recordset

        ' Selects every column for this key, and only the first row is read.
        rsTMP = g_objService.DB_ExecSelectSQL("Select * From SysPrvHardWare Where HardWareID = " & lKey)
        With rsTMP
            ' EOF straight after the query means there is no row with this key.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                ' Each column is copied in turn. Numeric columns go through SB_MyVal and Fix,
                ' which cuts fractions toward zero, so 2.7 becomes 2. Text columns go through
                ' SB_MyTrim, and MakingDate goes through DB_MyDate.
                LoadDataFromDB = True

                ' 装入每一个字段值

                ' 装入字段值:HardWareType
                lHardWareType = Fix(g_objService.SB_MyVal(.Fields("HardWareType").Value))

                ' 装入字段值:HardWareCode
                strHardWareCode = g_objService.SB_MyTrim(.Fields("HardWareCode").Value)

                ' 装入字段值:ValidFlag
                lValidFlag = Fix(g_objService.SB_MyVal(.Fields("ValidFlag").Value))

                ' 装入字段值:HWPersonNo
                strHWPersonNo = g_objService.SB_MyTrim(.Fields("HWPersonNo").Value)

                ' 装入字段值:CertFlag
                lCertFlag = Fix(g_objService.SB_MyVal(.Fields("CertFlag").Value))

                ' 装入字段值:MakingPersonNo
                strMakingPersonNo = g_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)

                ' 装入字段值:MakingDate
                dtMakingDate = g_objService.DB_MyDate(.Fields("MakingDate").Value)

                ' 装入字段值:HardWareNote
                strHardWareNote = g_objService.SB_MyTrim(.Fields("HardWareNote").Value)
            End If
	End With
	rsTMP.Close()
	
	Exit Function
	
LabErr: 
	strErrorMsg = strErrorMsg & ErrorToString()
	' The Nothing test covers an error before the recordset was returned; the state test avoids a
	' second Close.
	If Not rsTMP Is Nothing AndAlso rsTMP.State <> ObjectStateEnum.adStateClosed Then rsTMP.Close()
End Function

'-----------------------------------------------------------------------------------------
' 私有函数：GetUpdateSQL
' 说明：生成更新语句
'-----------------------------------------------------------------------------------------
Private Function GetUpdateSQL() As String
	Dim sqlTMP As String
	
	' Sets every column except the key. Text values go through SB_FormatSQLString and are quoted,
	' numbers are inserted bare, and the date is quoted in yyyy-MM-dd HH:mm:ss form, so the
	' ClearData default is written as 1900-01-01 00:00:00.
	sqlTMP = "Update SysPrvHardWare Set "
	
	' 处理字段:HardWareType
	sqlTMP = sqlTMP & "HardWareType=" & lHardWareType & ","
	
	' 处理字段:HardWareCode
	sqlTMP = sqlTMP & "HardWareCode='" & g_objService.SB_FormatSQLString(strHardWareCode) & "',"
	
	' 处理字段:ValidFlag
	sqlTMP = sqlTMP & "ValidFlag=" & lValidFlag & ","
	
	' 处理字段:HWPersonNo
	sqlTMP = sqlTMP & "HWPersonNo='" & g_objService.SB_FormatSQLString(strHWPersonNo) & "',"
	
	' 处理字段:CertFlag
	sqlTMP = sqlTMP & "CertFlag=" & lCertFlag & ","
	
	' 处理字段:MakingPersonNo
	sqlTMP = sqlTMP & "MakingPersonNo='" & g_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
	
	' 处理字段:MakingDate
	sqlTMP = sqlTMP & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
	
	' 处理字段:HardWareNote
	sqlTMP = sqlTMP & "HardWareNote='" & g_objService.SB_FormatSQLString(strHardWareNote) & "'"
	
	' The key comes from HardWareID, so the object must hold the ID of a loaded or inserted row.
	sqlTMP = sqlTMP & " Where HardWareID=" & lHardWareID
	
	GetUpdateSQL = sqlTMP
	
End Function

'-----------------------------------------------------------------------------------------
' 私有函数：GetInsertSQL
' 说明：生成插入语句
'-----------------------------------------------------------------------------------------
Private Function GetInsertSQL() As String
	Dim sqlTMP As String
	
	' The column list and the value list must keep the same order and the same count. The key is
	' left out because SaveToDB takes it from DB_GetInsertID.
	sqlTMP = "Insert Into SysPrvHardWare ("
	
	' 处理字段:HardWareType
	sqlTMP = sqlTMP & "HardWareType,"
	
	' 处理字段:HardWareCode
	sqlTMP = sqlTMP & "HardWareCode,"
	
	' 处理字段:ValidFlag
	sqlTMP = sqlTMP & "ValidFlag,"
	
	' 处理字段:HWPersonNo
	sqlTMP = sqlTMP & "HWPersonNo,"
	
	' 处理字段:CertFlag
	sqlTMP = sqlTMP & "CertFlag,"
	
	' 处理字段:MakingPersonNo
	sqlTMP = sqlTMP & "MakingPersonNo,"
	
	' 处理字段:MakingDate
	sqlTMP = sqlTMP & "MakingDate,"
	
	' 处理字段:HardWareNote
	sqlTMP = sqlTMP & "HardWareNote"
	
	' Values follow in the same order as the columns above, with the date in the same text form
	' that GetUpdateSQL uses.
	sqlTMP = sqlTMP & ") Values("
	
	' 处理字段:HardWareType
	sqlTMP = sqlTMP & lHardWareType & ","
	
	' 处理字段:HardWareCode
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strHardWareCode) & "',"
	
	' 处理字段:ValidFlag
	sqlTMP = sqlTMP & lValidFlag & ","
	
	' 处理字段:HWPersonNo
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strHWPersonNo) & "',"
	
	' 处理字段:CertFlag
	sqlTMP = sqlTMP & lCertFlag & ","
	
	' 处理字段:MakingPersonNo
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
	
	' 处理字段:MakingDate
	sqlTMP = sqlTMP & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
	
	' 处理字段:HardWareNote
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strHardWareNote) & "'"
	
	sqlTMP = sqlTMP & ")"
	
	GetInsertSQL = sqlTMP
End Function

'-----------------------------------------------------------------------------------------
' 方法：ClearData
' 说明：清除变量数据
'-----------------------------------------------------------------------------------------
Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
	'类变量
    lObjStatus = g_stt_New

    ' 普通属性	
    ' 清除 ID 编号 
    lHardWareID = -1
    ' 清除 HardWareType 编号 
    lHardWareType = 0
    ' 清除 HardWareCode 名称
    strHardWareCode = ""
		' 清除 ValidFlag 编号 
    lValidFlag = 0
    ' 清除 HWPersonNo 编号 
    strHWPersonNo = ""
		' 清除 CertFlag 编号 
		lCertFlag = 0
    ' 清除 MakingPersonNo 名称
    strMakingPersonNo = ""
		' 清除 MakingDate 日期
    dtMakingDate = CDate("1900-01-01")
		' 清除 HardWareNote 编号 
    strHardWareNote = ""
End Sub

'-----------------------------------------------------------------------------------------
' 私有函数：SetDefaultNew
' 说明：新增对象事设置缺省属性
'-----------------------------------------------------------------------------------------
Private Sub SetDefaultNew()
	' Construction yields an empty New record with ID -1 and the 1900-01-01 date.
	ClearData()
End Sub

'-----------------------------------------------------------------------------------------
' 私有函数：ChangeObjStatus
' 说明：根据对象当前状体修改对象状态
'-----------------------------------------------------------------------------------------
Private Sub ChangeObjStatus()
	' Only Object becomes ObjectModified. New stays New so that it is inserted, and NoObject stays
	' as it is, which SaveToDB rejects.
	Select Case lObjStatus
		Case g_stt_New
			'Nothing to do
		Case g_stt_NoObject
			'Nothing to do
		Case g_stt_Object
			'设置为修改对象状态..
            lObjStatus = g_stt_ObjectModified
		Case g_stt_ObjectModified
			'Nothing to do
	End Select
End Sub
End Class
