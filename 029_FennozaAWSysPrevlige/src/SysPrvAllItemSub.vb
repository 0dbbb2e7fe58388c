' Maps one row of the SysPrvAllItemSub table, keyed by PrvAllItemSubID, onto an object and tracks
' whether that object is new, loaded or edited. SetService supplies the g_objService connection
' that LoadFromDB, SaveToDB and Delete send their SQL through. LoadFromDB fills the fields through
' LoadDataFromDB and sets the status to Object. Tracked property setters then move the status to
' ObjectModified through ChangeObjStatus, and SaveToDB uses the status to choose between
' GetInsertSQL and GetUpdateSQL. ClearData resets every field and sets the status back to New; it
' runs on construction, after a failed load and after a successful delete.
Option Strict Off
Option Explicit On 
Imports ADODB

Public Class SysPrvAllItemSub
	Inherits CalvoBex.SysBaseCargo
	
	'本地属性：
	Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' The shown code only appends to this text and never resets it, so messages from several
    ''' failed calls run together in ErrorMessage.
    ''' </summary>
    Private strErrorMsg As String
	
    ''' <summary>
    ''' Primary key. A value of -1 means the object has no row yet. Its setter does not call
    ''' ChangeObjStatus, so assigning only the key never makes SaveToDB write anything.
    ''' </summary>
    Private lPrvAllItemSubID As Integer
    ''' <summary>
    ''' ClearData starts this at -1, while the other numeric columns start at 0.
    ''' </summary>
    Private lPrvAllItemID As Integer
    Private strSubItemDesc As String
    Private lSubValidFlag As Integer
    Private strSubSQLItem As String
    Private lFormListIndex As Integer
    Private lDBFieldIndex As Integer
    Private lOperatorType As Integer
    Private lValueType As Integer
    Private strMyValue As String
    Private lRelationType As Integer
	
	
	Public Sub New()
		SetDefaultNew()
	End Sub
	
	''' <summary>
	''' Stores the server only when it reports a live connection. Otherwise it returns False and
	''' leaves the earlier g_objService in place. Every load, save and delete call goes through
	''' g_objService.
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
			' Writes the status directly, without ChangeObjStatus, so a caller can force any
			' state. That includes NoObject, which SaveToDB rejects with its state error.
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
	' -------- PrvAllItemSubID 属性  ---------
	Public Property PrvAllItemSubID() As Integer
		Get
			PrvAllItemSubID = lPrvAllItemSubID
		End Get
		Set(ByVal Value As Integer)
			lPrvAllItemSubID = Value
		End Set
	End Property
    ' --------- 属性  ------------
    ' -------- PrvAllItemID 属性  ---------
    Public Property PrvAllItemID() As Integer
        Get
            PrvAllItemID = lPrvAllItemID
        End Get
        Set(ByVal Value As Integer)
            ' Each tracked setter reports a change only when the new value differs. Writing the
            ' same value back keeps a loaded object in the Object state, and SaveToDB then skips
            ' the update.
            If lPrvAllItemID <> Value Then
                lPrvAllItemID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- SubItemDesc 属性  ---------
    Public Property SubItemDesc() As String
        Get
            SubItemDesc = strSubItemDesc
        End Get
        Set(ByVal Value As String)
            If strSubItemDesc <> Value Then
                strSubItemDesc = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- SubValidFlag 属性  ---------
    Public Property SubValidFlag() As Integer
        Get
            SubValidFlag = lSubValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lSubValidFlag <> Value Then
                lSubValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- SubSQLItem 属性  ---------
    Public Property SubSQLItem() As String
        Get
            SubSQLItem = strSubSQLItem
        End Get
        Set(ByVal Value As String)
            If strSubSQLItem <> Value Then
                strSubSQLItem = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- FormListIndex 属性  ---------
    Public Property FormListIndex() As Integer
        Get
            FormListIndex = lFormListIndex
        End Get
        Set(ByVal Value As Integer)
            If lFormListIndex <> Value Then
                lFormListIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- DBFieldIndex 属性  ---------
    Public Property DBFieldIndex() As Integer
        Get
            DBFieldIndex = lDBFieldIndex
        End Get
        Set(ByVal Value As Integer)
            If lDBFieldIndex <> Value Then
                lDBFieldIndex = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- OperatorType 属性  ---------
    Public Property OperatorType() As Integer
        Get
            OperatorType = lOperatorType
        End Get
        Set(ByVal Value As Integer)
            If lOperatorType <> Value Then
                lOperatorType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- ValueType 属性  ---------
    Public Property ValueType() As Integer
        Get
            ValueType = lValueType
        End Get
        Set(ByVal Value As Integer)
            If lValueType <> Value Then
                lValueType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- MyValue 属性  ---------
    Public Property MyValue() As String
        Get
            MyValue = strMyValue
        End Get
        Set(ByVal Value As String)
            If strMyValue <> Value Then
                strMyValue = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' --------- 属性  ------------
    ' -------- RelationType 属性  ---------
    Public Property RelationType() As Integer
        Get
            RelationType = lRelationType
        End Get
        Set(ByVal Value As Integer)
            If lRelationType <> Value Then
                lRelationType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '-----------------------------------------------------------------------------------------
    ' 方法：LoadFromDb
    ' 说明：装入单一记录
    '-----------------------------------------------------------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Every failure below jumps to LabErr, which clears the object and returns False.
        On Error GoTo LabErr


        ' A default or negative key falls back to the current ID. If that is also negative, the
        ' function returns False with no message and leaves the fields untouched.
        If lKey < 0 Then lKey = lPrvAllItemSubID
        If lKey < 0 Then Exit Function


        LoadFromDB = False
        If g_objService.DB_IsConnect Then
            ' When no row has this key, LoadDataFromDB returns False. That result is sent to the
            ' error label, so the object is cleared rather than left partly filled.
            If Not LoadDataFromDB(lKey) Then GoTo LabErr
            ' LoadDataFromDB does not read the row's own key column, so the ID is taken from the
            ' key that was asked for.
            lPrvAllItemSubID = lKey '保存以便更新

            LoadFromDB = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LabErr
        End If

        ' Reached only on success, and a freshly loaded object starts unmodified.
        lObjStatus = g_stt_Object


        Exit Function

LabErr:
        ' After any failure the object is empty, with status New and ID -1.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()


    End Function
	'-----------------------------------------------------------------------------------------
	' 方法：CopyFromDb
	' 说明：复制一个存盘的但未载入的对象
	'-----------------------------------------------------------------------------------------
	Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
		' On success the row's values stay in memory with ID -1 and status New, so the next
		' SaveToDB inserts them as a new row. For example, asking for key 12 while row 12 is
		' loaded and unchanged skips the database; any other case loads the row first.
		If lKey < 0 Then lKey = lPrvAllItemSubID
		
		If lKey < 0 Then
			CopyFromDB = False
		Else
			' Only an unmodified loaded object takes this shortcut. As on the reload path, the ID
			' is dropped and the status flips to New. An ObjectModified object falls through to
			' a reload, so its unsaved edits are lost.
			If lKey = lPrvAllItemSubID And lObjStatus = g_stt_Object Then
				'已载入
				lPrvAllItemSubID = -1
				lObjStatus = g_stt_New
				CopyFromDB = True
			Else
				If LoadFromDB(lKey) Then
					lPrvAllItemSubID = -1
					lObjStatus = g_stt_New
					CopyFromDB = True
				Else
					' LoadFromDB has already cleared the object and appended its error text.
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
			' The status decides the write. New inserts, ObjectModified updates, Object writes
			' nothing and still returns True, and any other status is reported as an error.
			Select Case lObjStatus
				Case g_stt_New
                    sqlTMP = GetInsertSQL()
                    ' DB_GetInsertID is given the insert statement, and its return value becomes
                    ' the ID. Only a positive value counts as success; otherwise the object keeps
                    ' status New and holds that non-positive ID.
                    lPrvAllItemSubID = g_objService.DB_GetInsertID(sqlTMP)
                    If lPrvAllItemSubID > 0 Then
                        lObjStatus = g_stt_Object
                        SaveToDB = True
                        Exit Function
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LabErr
                    End If
				Case g_stt_ObjectModified
					sqlTMP = GetUpdateSQL()
                    ' The update writes every column, not only the changed ones. If it fails, the
                    ' status stays ObjectModified, so a later SaveToDB tries the update again.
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
		
' Reached only through GoTo, and the function then returns False.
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

        ' Deletes by the explicit key or else by the current ID. On success this object's fields
        ' are cleared even when the key named a different row.
        If lKey < 0 Then lKey = lPrvAllItemSubID

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If g_objService.DB_IsConnect Then
            sqlTMP = "Delete From SysPrvAllItemSub Where PrvAllItemSubID= " & lKey

            ' A failed delete jumps past ClearData, so the fields and status stay as they were.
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

        ' A successful delete leaves an empty object with status New and ID -1.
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

        ' The query asks for every column, and only the first row returned is read.
        rsTMP = g_objService.DB_ExecSelectSQL("Select * From SysPrvAllItemSub Where PrvAllItemSubID = " & lKey)
        With rsTMP
            ' EOF right after the query means no row has this key, and the caller treats that as a
            ' failed load.
            If .EOF Then
                LoadDataFromDB = False
                rsTMP.Close()
                Exit Function
            Else
                ' From here each column is copied into its field. Numeric columns pass through
                ' SB_MyVal and then Fix, which drops any fraction toward zero, so a stored 3.9
                ' becomes 3 and -3.9 becomes -3. Text columns pass through SB_MyTrim.
                LoadDataFromDB = True

                ' 装入每一个字段值

                ' 装入字段值:PrvAllItemID
                lPrvAllItemID = Fix(g_objService.SB_MyVal(.Fields("PrvAllItemID").Value))

                ' 装入字段值:SubItemDesc
                strSubItemDesc = g_objService.SB_MyTrim(.Fields("SubItemDesc").Value)

                ' 装入字段值:SubValidFlag
                lSubValidFlag = Fix(g_objService.SB_MyVal(.Fields("SubValidFlag").Value))

                ' 装入字段值:SubSQLItem
                strSubSQLItem = g_objService.SB_MyTrim(.Fields("SubSQLItem").Value)

                ' 装入字段值:FormListIndex
                lFormListIndex = Fix(g_objService.SB_MyVal(.Fields("FormListIndex").Value))

                ' 装入字段值:DBFieldIndex
                lDBFieldIndex = Fix(g_objService.SB_MyVal(.Fields("DBFieldIndex").Value))

                ' 装入字段值:OperatorType
                lOperatorType = Fix(g_objService.SB_MyVal(.Fields("OperatorType").Value))

                ' 装入字段值:ValueType
                lValueType = Fix(g_objService.SB_MyVal(.Fields("ValueType").Value))

                ' 装入字段值:MyValue
                strMyValue = g_objService.SB_MyTrim(.Fields("MyValue").Value)

                ' 装入字段值:RelationType
                lRelationType = Fix(g_objService.SB_MyVal(.Fields("RelationType").Value))
            End If
	End With
	
	rsTMP.Close()
	Exit Function
	
LabErr: 
	strErrorMsg = strErrorMsg & ErrorToString()
	' The Nothing check covers an error raised before the query returned a recordset. The state
	' check avoids closing a recordset that is already closed.
	If Not rsTMP Is Nothing AndAlso rsTMP.State <> ObjectStateEnum.adStateClosed Then rsTMP.Close()
End Function

'-----------------------------------------------------------------------------------------
' 私有函数：GetUpdateSQL
' 说明：生成更新语句
'-----------------------------------------------------------------------------------------
Private Function GetUpdateSQL() As String
	Dim sqlTMP As String
	
	' Sets every column except the key. Text values are quoted after SB_FormatSQLString, and
	' numbers are inserted bare. With ID 5 and RelationType 2, the statement ends in
	' RelationType=2 Where PrvAllItemSubID=5.
	sqlTMP = "Update SysPrvAllItemSub Set "
	
	' 处理字段:PrvAllItemID
	sqlTMP = sqlTMP & "PrvAllItemID=" & lPrvAllItemID & ","
	
	' 处理字段:SubItemDesc
	sqlTMP = sqlTMP & "SubItemDesc='" & g_objService.SB_FormatSQLString(strSubItemDesc) & "',"
	
	' 处理字段:SubValidFlag
	sqlTMP = sqlTMP & "SubValidFlag=" & lSubValidFlag & ","
	
	' 处理字段:SubSQLItem
	sqlTMP = sqlTMP & "SubSQLItem='" & g_objService.SB_FormatSQLString(strSubSQLItem) & "',"
	
	' 处理字段:FormListIndex
	sqlTMP = sqlTMP & "FormListIndex=" & lFormListIndex & ","
	
	' 处理字段:DBFieldIndex
	sqlTMP = sqlTMP & "DBFieldIndex=" & lDBFieldIndex & ","
	
	' 处理字段:OperatorType
	sqlTMP = sqlTMP & "OperatorType=" & lOperatorType & ","
	
	' 处理字段:ValueType
	sqlTMP = sqlTMP & "ValueType=" & lValueType & ","
	
	' 处理字段:MyValue
	sqlTMP = sqlTMP & "MyValue='" & g_objService.SB_FormatSQLString(strMyValue) & "',"
	
	' 处理字段:RelationType
	sqlTMP = sqlTMP & "RelationType=" & lRelationType & ""
	
	' The key comes from the field, so the object must hold the ID of the row it was loaded from
	' or inserted as.
	sqlTMP = sqlTMP & " Where PrvAllItemSubID=" & lPrvAllItemSubID
	
	GetUpdateSQL = sqlTMP
	
End Function

'-----------------------------------------------------------------------------------------
' 私有函数：GetInsertSQL
' 说明：生成插入语句
'-----------------------------------------------------------------------------------------
Private Function GetInsertSQL() As String
	Dim sqlTMP As String
	
	' The column list and the value list are built in the same order and must stay aligned. A new
	' column therefore has to be added to both, and also to GetUpdateSQL, LoadDataFromDB and
	' ClearData. The key is left out because SaveToDB takes it from DB_GetInsertID.
	sqlTMP = "Insert Into SysPrvAllItemSub ("
	
	' 处理字段:PrvAllItemID
	sqlTMP = sqlTMP & "PrvAllItemID,"
	
	' 处理字段:SubItemDesc
	sqlTMP = sqlTMP & "SubItemDesc,"
	
	' 处理字段:SubValidFlag
	sqlTMP = sqlTMP & "SubValidFlag,"
	
	' 处理字段:SubSQLItem
	sqlTMP = sqlTMP & "SubSQLItem,"
	
	' 处理字段:FormListIndex
	sqlTMP = sqlTMP & "FormListIndex,"
	
	' 处理字段:DBFieldIndex
	sqlTMP = sqlTMP & "DBFieldIndex,"
	
	' 处理字段:OperatorType
	sqlTMP = sqlTMP & "OperatorType,"
	
	' 处理字段:ValueType
	sqlTMP = sqlTMP & "ValueType,"
	
	' 处理字段:MyValue
	sqlTMP = sqlTMP & "MyValue,"
	
	' 处理字段:RelationType
	sqlTMP = sqlTMP & "RelationType"
	
	sqlTMP = sqlTMP & ") Values("
	
	' 处理字段:PrvAllItemID
	sqlTMP = sqlTMP & lPrvAllItemID & ","
	
	' 处理字段:SubItemDesc
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strSubItemDesc) & "',"
	
	' 处理字段:SubValidFlag
	sqlTMP = sqlTMP & lSubValidFlag & ","
	
	' 处理字段:SubSQLItem
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strSubSQLItem) & "',"
	
	' 处理字段:FormListIndex
	sqlTMP = sqlTMP & lFormListIndex & ","
	
	' 处理字段:DBFieldIndex
	sqlTMP = sqlTMP & lDBFieldIndex & ","
	
	' 处理字段:OperatorType
	sqlTMP = sqlTMP & lOperatorType & ","
	
	' 处理字段:ValueType
	sqlTMP = sqlTMP & lValueType & ","
	
	' 处理字段:MyValue
	sqlTMP = sqlTMP & "'" & g_objService.SB_FormatSQLString(strMyValue) & "',"
	
	' 处理字段:RelationType
	sqlTMP = sqlTMP & lRelationType & ""
	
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
    lPrvAllItemSubID = -1
    ' 清除 PrvAllItemID 编号 
    lPrvAllItemID = -1
    ' 清除 SubItemDesc 名称
    strSubItemDesc = ""
		' 清除 SubValidFlag 编号 
    lSubValidFlag = 0
    ' 清除 SubSQLItem 编号 
		strSubSQLItem = ""
		' 清除 FormListIndex 编号 
		lFormListIndex = 0
		' 清除 DBFieldIndex 编号 
		lDBFieldIndex = 0
		' 清除 OperatorType 编号 
		lOperatorType = 0
		' 清除 ValueType 编号 
		lValueType = 0
		' 清除 MyValue 编号 
		strMyValue = ""
		' 清除 RelationType 编号 
		lRelationType = 0
End Sub

'-----------------------------------------------------------------------------------------
' 私有函数：SetDefaultNew
' 说明：新增对象事设置缺省属性
'-----------------------------------------------------------------------------------------
Private Sub SetDefaultNew()
	' A new object starts as an empty record with status New and ID -1.
	ClearData()
End Sub

'-----------------------------------------------------------------------------------------
' 私有函数：ChangeObjStatus
' 说明：根据对象当前状体修改对象状态
'-----------------------------------------------------------------------------------------
Private Sub ChangeObjStatus()
	' Only Object moves, to ObjectModified. A New object stays New, so after edits it is still
	' inserted. NoObject is left unchanged, and SaveToDB refuses it.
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
