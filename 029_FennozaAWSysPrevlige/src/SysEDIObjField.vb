' Keeps one row of the SysEDIObjField table in memory and moves it to and from the database
' through the shared G_objService connection. Each column setter except EDIObjFieldID's compares
' the new value and, when it differs, calls ChangeObjStatus, which turns a SAVED object into
' CHANGED; SaveToDB then picks INSERT or UPDATE from that status. LoadFromDB reads a row through
' LoadDataFromDB and marks it SAVED, CopyFromDB turns a loaded row into a NEW one that saves as a
' fresh row, and Delete removes a row and clears the object. SQL text is built by string
' concatenation in GetInsertSQL and GetUpdateSQL, and failures return False and append text to
' ErrorMessage.
Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.CalvoBex
Public Class SysEDIObjField
  Inherits SysBaseCargo

  '编号	EDIObjFieldID
  '对象编号	EDIObjectID
  '字段类型	EDIFieldType
  '字段说明	EDIFieldNote
  '匹配列索引	MatchColIdx
  '数据类型	DataType
  '多产品匹配SQL	MTMatchSQL
  '字段转换脚本	FieldCvtScript
  '字段缺省值	FieldDefValue
  '必输字段	MustFlag
  '业务中对象字段属性名称	ObjPropertyName
  '业务中对象字段名称	FieldName
  '相同数据类型检测	DuplicateType
  '相同数据类型检测SQL	DuplicateChkSQL
  '覆盖数据标识	OverWriteFlag
  '有效标志	ValidFlag

  '-----------------------------------------------
  Private lObjStatus As SysObjStatusConstants
  ''' <summary>
  ''' The DB methods append their error text to this field and none of them reset it, so messages
  ''' from earlier failures stay in front of later ones; only the ErrorMessage setter replaces it.
  ''' </summary>
  Private strErrorMsg As String

  '编号
  Private lEDIObjFieldID As Integer
  '对象编号
  Private lEDIObjectID As Integer
  '字段类型
  Private lEDIFieldType As Integer
  '字段说明
  Private strEDIFieldNote As String
  '匹配列索引
  Private lMatchColIdx As Integer
  '数据类型
  Private lDataType As Integer
  '多产品匹配SQL
  Private strMTMatchSQL As String
  '字段转换脚本
  Private strFieldCvtScript As String
  '字段缺省值
  Private strFieldDefValue As String
  '必输字段
  Private lMustFlag As Integer
  '业务中对象字段属性名称
  Private strObjPropertyName As String
  '业务中对象字段名称
  Private strFieldName As String
  '相同数据类型检测
  Private lDuplicateType As Integer
  '相同数据类型检测SQL
  Private strDuplicateChkSQL As String
  '覆盖数据标识
  Private lOverWriteFlag As Integer
  '有效标志
  Private lValidFlag As Integer

  ''' <summary>
  ''' A new object starts from the ClearData values: ID and EDIObjectID at -1, other numbers 0,
  ''' strings empty.
  ''' </summary>
  Sub New()
    SetDefaultNew()
  End Sub
  ''' <summary>
  ''' 设置Service组件
  ''' </summary>
  Public Function SetService(ByVal objSvc As SysServer) As Boolean
    ' The service is stored only when its connection is open; on False the previously held
    ' G_objService is kept, and every DB method below goes through whatever service is held.
    If objSvc.DB_IsConnect() Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function
  ''' <summary>
  ''' The public setter lets callers force a status directly, for example OBJ_NEW to make SaveToDB
  ''' insert again; it does not go through ChangeObjStatus.
  ''' </summary>
  Public Property ObjStatus() As SysObjStatusConstants
    Get
      ObjStatus = Me.lObjStatus
    End Get
    Set(ByVal Value As SysObjStatusConstants)
      If Me.lObjStatus <> Value Then
        Me.lObjStatus = Value
      End If
    End Set
  End Property
  Public Property ErrorMessage() As String
    Get
      ErrorMessage = Me.strErrorMsg
    End Get
    Set(ByVal Value As String)
      Me.strErrorMsg = Value
    End Set
  End Property
  ''' <summary>
  ''' Setting the ID does not call ChangeObjStatus, so it never marks the object CHANGED, yet
  ''' GetUpdateSQL uses it in the WHERE clause and LoadFromDB, CopyFromDB and Delete fall back to it
  ''' when no key is passed.
  ''' </summary>
  Public Property EDIObjFieldID() As Integer
    Get
      EDIObjFieldID = Me.lEDIObjFieldID
    End Get
    Set(ByVal Value As Integer)
      Me.lEDIObjFieldID = Value
    End Set
  End Property
  Public Property EDIObjectID() As Integer
    Get
      EDIObjectID = Me.lEDIObjectID
    End Get
    Set(ByVal Value As Integer)
      ' Comparing first means assigning the same value leaves a SAVED object SAVED; only a real
      ' change goes through ChangeObjStatus. Every column setter below follows the same pattern.
      If Me.lEDIObjectID <> Value Then
        Me.lEDIObjectID = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property EDIFieldType() As Integer
    Get
      EDIFieldType = Me.lEDIFieldType
    End Get
    Set(ByVal Value As Integer)
      If Me.lEDIFieldType <> Value Then
        Me.lEDIFieldType = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property EDIFieldNote() As String
    Get
      EDIFieldNote = Me.strEDIFieldNote
    End Get
    Set(ByVal Value As String)
      If Me.strEDIFieldNote <> Value Then
        Me.strEDIFieldNote = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property MatchColIdx() As Integer
    Get
      MatchColIdx = Me.lMatchColIdx
    End Get
    Set(ByVal Value As Integer)
      If Me.lMatchColIdx <> Value Then
        Me.lMatchColIdx = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property DataType() As Integer
    Get
      DataType = Me.lDataType
    End Get
    Set(ByVal Value As Integer)
      If Me.lDataType <> Value Then
        Me.lDataType = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property MTMatchSQL() As String
    Get
      MTMatchSQL = Me.strMTMatchSQL
    End Get
    Set(ByVal Value As String)
      If Me.strMTMatchSQL <> Value Then
        Me.strMTMatchSQL = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property FieldCvtScript() As String
    Get
      FieldCvtScript = Me.strFieldCvtScript
    End Get
    Set(ByVal Value As String)
      If Me.strFieldCvtScript <> Value Then
        Me.strFieldCvtScript = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property FieldDefValue() As String
    Get
      FieldDefValue = Me.strFieldDefValue
    End Get
    Set(ByVal Value As String)
      If Me.strFieldDefValue <> Value Then
        Me.strFieldDefValue = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property MustFlag() As Integer
    Get
      MustFlag = Me.lMustFlag
    End Get
    Set(ByVal Value As Integer)
      If Me.lMustFlag <> Value Then
        Me.lMustFlag = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property ObjPropertyName() As String
    Get
      ObjPropertyName = Me.strObjPropertyName
    End Get
    Set(ByVal Value As String)
      If Me.strObjPropertyName <> Value Then
        Me.strObjPropertyName = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property FieldName() As String
    Get
      FieldName = Me.strFieldName
    End Get
    Set(ByVal Value As String)
      If Me.strFieldName <> Value Then
        Me.strFieldName = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property DuplicateType() As Integer
    Get
      DuplicateType = Me.lDuplicateType
    End Get
    Set(ByVal Value As Integer)
      If Me.lDuplicateType <> Value Then
        Me.lDuplicateType = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property DuplicateChkSQL() As String
    Get
      DuplicateChkSQL = Me.strDuplicateChkSQL
    End Get
    Set(ByVal Value As String)
      If Me.strDuplicateChkSQL <> Value Then
        Me.strDuplicateChkSQL = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property OverWriteFlag() As Integer
    Get
      OverWriteFlag = Me.lOverWriteFlag
    End Get
    Set(ByVal Value As Integer)
      If Me.lOverWriteFlag <> Value Then
        Me.lOverWriteFlag = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property ValidFlag() As Integer
    Get
      ValidFlag = Me.lValidFlag
    End Get
    Set(ByVal Value As Integer)
      If Me.lValidFlag <> Value Then
        Me.lValidFlag = Value
        Me.ChangeObjStatus()
      End If
    End Set
  End Property

  'DB operations
  Public Overloads Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    LoadFromDB = True
    ' A negative key means use this object's own ID; if that is also negative, as it is after
    ' ClearData, False comes back without touching the data or ErrorMessage.
    If lKey < 0 Then lKey = Me.lEDIObjFieldID
    If lKey < 0 Then LoadFromDB = False : Exit Function
    ' From here the result stays False until the load succeeds.
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      ' LoadDataFromDB fills the private fields directly, not through the setters, so the status
      ' is untouched until the explicit SAVED below.
      If Me.LoadDataFromDB(lKey) = False Then GoTo L1
      Me.lEDIObjFieldID = lKey
      LoadFromDB = True
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' Reached only on success; the loaded row now counts as unmodified, so later setter changes
    ' flip it to CHANGED and SaveToDB updates this key.
    Me.lObjStatus = SysObjStatusConstants.OBJ_SAVED
    Exit Function

L1:
    ' Any failure, including a missing row or no connection, wipes all fields through ClearData,
    ' so the object no longer holds what it held before the call.
    Me.ClearData()
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    Return False
  End Function
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    If lKey < 0 Then lKey = Me.lEDIObjFieldID
    If lKey < 0 Then CopyFromDB = False : Exit Function

    ' If this object already holds the saved row for lKey, it becomes a copy without a reload.
    ' The ID is set to -1 here as on the reload path below, and SaveToDB inserts either way.
    If lKey = Me.lEDIObjFieldID And Me.lObjStatus = SysObjStatusConstants.OBJ_SAVED Then
      Me.lEDIObjFieldID = -1
      Me.lObjStatus = SysObjStatusConstants.OBJ_NEW
      CopyFromDB = True
      Exit Function
    End If
    ' On this path a failed load has already cleared the object through LoadFromDB. On success the
    ' row's values stay, but ID -1 and NEW make the next SaveToDB insert them as a new row, so
    ' copying row 12 yields an object whose save stores a newly returned ID.
    If Me.LoadFromDB(lKey) = True Then
      Me.lEDIObjFieldID = -1
      Me.lObjStatus = SysObjStatusConstants.OBJ_NEW
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If
  End Function
  Public Function SaveToDB() As Boolean
    On Error GoTo L2
    Dim strSQL As String
    If G_objService.DB_IsConnect Then
      ' The status picks the statement: NEW inserts, CHANGED updates, SAVED is a successful no-op,
      ' and any other value, such as OBJ_DELETED, is reported as an error.
      Select Case Me.lObjStatus
        Case SysObjStatusConstants.OBJ_NEW

          strSQL = Me.GetInsertSQL()

          ' The value returned for the insert is stored before it is checked, so after a failed
          ' insert the ID holds that returned value instead of its earlier one; only a result
          ' above 0 counts as the new row's key.
          Me.lEDIObjFieldID = G_objService.DB_GetInsertID(strSQL, False)
          If Me.lEDIObjFieldID > 0 Then
            Me.lObjStatus = SysObjStatusConstants.OBJ_SAVED
            SaveToDB = True
            Exit Function
          Else
            Me.strErrorMsg = "新增数据错误!"
            GoTo L2
          End If
        Case SysObjStatusConstants.OBJ_CHANGED

          strSQL = Me.GetUpdateSQL()
          ' The UPDATE targets the row whose key is in lEDIObjFieldID, normally set by an earlier
          ' load or insert.
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            Me.lObjStatus = SysObjStatusConstants.OBJ_SAVED
            SaveToDB = True
            Exit Function
          Else
            Me.strErrorMsg = "更新数据错误!"
            GoTo L2
          End If
        Case SysObjStatusConstants.OBJ_SAVED
          SaveToDB = True
          Exit Function
        Case Else
          Me.strErrorMsg = "当前对象状态错误!"
          GoTo L2
      End Select
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L2
    End If
    Exit Function

L2:
    ' Every error path appends ErrorToString(), the text of the current runtime error, to any
    ' message set above.
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    SaveToDB = False
    Exit Function
  End Function
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    Dim strSQL As String
    ' Same key fallback as LoadFromDB, but here a missing key also sets a message.
    If lKey < 0 Then lKey = Me.lEDIObjFieldID
    If lKey < 0 Then
      Delete = False
      Me.strErrorMsg = "请输入编号!"
      Exit Function
    End If
    Delete = False
    If G_objService.DB_IsConnect Then
      ' Deletes by the key given, which may differ from this object's own ID.
      strSQL = "Delete From SysEDIObjField Where EDIObjFieldID= " & CStr(lKey)
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        Me.lObjStatus = SysObjStatusConstants.OBJ_NEW
        Delete = True
      Else
        Me.strErrorMsg = "删除数据错误!"
        GoTo L1
      End If
      Delete = True
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' After a successful delete every field is cleared, including the ID and the status, so the
    ' OBJ_NEW set above is replaced by ClearData's value; this happens even when the deleted key
    ' was not this object's own ID.
    Me.ClearData()
    Exit Function

L1:
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    Return False
  End Function
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    On Error GoTo L0
    Dim rs As ADODB.Recordset = Nothing
    Dim strSQL As String

    ' The key is an Integer, so it is appended as plain digits.
    strSQL = "Select * From SysEDIObjField Where EDIObjFieldID = " & CStr(lKey)
    rs = G_objService.DB_ExecSelectSQL(strSQL, False)

    ' No matching row gives False with ErrorMessage untouched; LoadFromDB then clears the object.
    If (rs.EOF) Then
      LoadDataFromDB = False
      rs.Close()
      Exit Function
    End If

    LoadDataFromDB = True

    ' Numeric columns go through SB_MyVal and text columns through SB_MyTrim before landing in the
    ' private fields; a new column needs a matching entry here, in ClearData, GetInsertSQL and
    ' GetUpdateSQL.
    Me.lEDIObjFieldID = G_objService.SB_MyVal(rs.Fields("EDIObjFieldID").Value)
    Me.lEDIObjectID = G_objService.SB_MyVal(rs.Fields("EDIObjectID").Value)
    Me.lEDIFieldType = G_objService.SB_MyVal(rs.Fields("EDIFieldType").Value)
    Me.strEDIFieldNote = G_objService.SB_MyTrim(rs.Fields("EDIFieldNote").Value)
    Me.lMatchColIdx = G_objService.SB_MyVal(rs.Fields("MatchColIdx").Value)
    Me.lDataType = G_objService.SB_MyVal(rs.Fields("DataType").Value)
    Me.strMTMatchSQL = G_objService.SB_MyTrim(rs.Fields("MTMatchSQL").Value)
    Me.strFieldCvtScript = G_objService.SB_MyTrim(rs.Fields("FieldCvtScript").Value)
    Me.strFieldDefValue = G_objService.SB_MyTrim(rs.Fields("FieldDefValue").Value)
    Me.lMustFlag = G_objService.SB_MyVal(rs.Fields("MustFlag").Value)
    Me.strObjPropertyName = G_objService.SB_MyTrim(rs.Fields("ObjPropertyName").Value)
    Me.strFieldName = G_objService.SB_MyTrim(rs.Fields("FieldName").Value)
    Me.lDuplicateType = G_objService.SB_MyVal(rs.Fields("DuplicateType").Value)
    Me.strDuplicateChkSQL = G_objService.SB_MyTrim(rs.Fields("DuplicateChkSQL").Value)
    Me.lOverWriteFlag = G_objService.SB_MyVal(rs.Fields("OverWriteFlag").Value)
    Me.lValidFlag = G_objService.SB_MyVal(rs.Fields("ValidFlag").Value)
    rs.Close()
    Exit Function

L0:
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    ' The recordset may be Nothing if the select itself failed, or already closed, so it is closed
    ' only when open.
    If Not rs Is Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
    Return False
  End Function
  Friend Function GetUpdateSQL() As String
    Dim strSQL As String
    ' Integer columns are written unquoted via CStr and text columns are wrapped in single quotes
    ' after SB_FormatSQLString. With ID 12, EDIObjectID 5 and ValidFlag 1 the text begins "Update
    ' SysEDIObjField Set EDIObjectID=5," and ends "ValidFlag=1 Where EDIObjFieldID=12".
    strSQL = "Update SysEDIObjField Set "
    strSQL = strSQL & "EDIObjectID=" & CStr(Me.lEDIObjectID) & ","
    strSQL = strSQL & "EDIFieldType=" & CStr(Me.lEDIFieldType) & ","
    strSQL = strSQL & "EDIFieldNote='" & G_objService.SB_FormatSQLString(Me.strEDIFieldNote) & "',"
    strSQL = strSQL & "MatchColIdx=" & CStr(Me.lMatchColIdx) & ","
    strSQL = strSQL & "DataType=" & CStr(Me.lDataType) & ","
    strSQL = strSQL & "MTMatchSQL='" & G_objService.SB_FormatSQLString(Me.strMTMatchSQL) & "',"
    strSQL = strSQL & "FieldCvtScript='" & G_objService.SB_FormatSQLString(Me.strFieldCvtScript) & "',"
    strSQL = strSQL & "FieldDefValue='" & G_objService.SB_FormatSQLString(Me.strFieldDefValue) & "',"
    strSQL = strSQL & "MustFlag=" & CStr(Me.lMustFlag) & ","
    strSQL = strSQL & "ObjPropertyName='" & G_objService.SB_FormatSQLString(Me.strObjPropertyName) & "',"
    strSQL = strSQL & "FieldName='" & G_objService.SB_FormatSQLString(Me.strFieldName) & "',"
    strSQL = strSQL & "DuplicateType=" & CStr(Me.lDuplicateType) & ","
    strSQL = strSQL & "DuplicateChkSQL='" & G_objService.SB_FormatSQLString(Me.strDuplicateChkSQL) & "',"
    strSQL = strSQL & "OverWriteFlag=" & CStr(Me.lOverWriteFlag) & ","
    strSQL = strSQL & "ValidFlag=" & CStr(Me.lValidFlag) & ""

    strSQL = strSQL & " Where EDIObjFieldID=" & CStr(Me.lEDIObjFieldID)

    GetUpdateSQL = strSQL
  End Function
  Friend Function GetInsertSQL() As String
    Dim strSQL As String
    ' EDIObjFieldID is left out so the database supplies it, which SaveToDB reads back; the column
    ' list and the Values list must stay in the same order, so EDIObjectID 5 and EDIFieldType 2
    ' become "Values(5,2," followed by the quoted EDIFieldNote.
    strSQL = "Insert Into SysEDIObjField ("
    strSQL = strSQL & "EDIObjectID,"
    strSQL = strSQL & "EDIFieldType,"
    strSQL = strSQL & "EDIFieldNote,"
    strSQL = strSQL & "MatchColIdx,"
    strSQL = strSQL & "DataType,"
    strSQL = strSQL & "MTMatchSQL,"
    strSQL = strSQL & "FieldCvtScript,"
    strSQL = strSQL & "FieldDefValue,"
    strSQL = strSQL & "MustFlag,"
    strSQL = strSQL & "ObjPropertyName,"
    strSQL = strSQL & "FieldName,"
    strSQL = strSQL & "DuplicateType,"
    strSQL = strSQL & "DuplicateChkSQL,"
    strSQL = strSQL & "OverWriteFlag,"
    strSQL = strSQL & "ValidFlag"
    strSQL = strSQL & ") Values("
    strSQL = strSQL & CStr(Me.lEDIObjectID) & ","
    strSQL = strSQL & CStr(Me.lEDIFieldType) & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strEDIFieldNote) & "',"
    strSQL = strSQL & CStr(Me.lMatchColIdx) & ","
    strSQL = strSQL & CStr(Me.lDataType) & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMTMatchSQL) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strFieldCvtScript) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strFieldDefValue) & "',"
    strSQL = strSQL & CStr(Me.lMustFlag) & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strObjPropertyName) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strFieldName) & "',"
    strSQL = strSQL & CStr(Me.lDuplicateType) & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strDuplicateChkSQL) & "',"
    strSQL = strSQL & CStr(Me.lOverWriteFlag) & ","
    strSQL = strSQL & CStr(Me.lValidFlag) & ""
    strSQL = strSQL & ")"

    GetInsertSQL = strSQL
  End Function

  ''' <summary>
  ''' Resets every column field and the status to 0 while leaving ErrorMessage as it is; the
  ''' constructor (through SetDefaultNew), LoadFromDB on failure and Delete on success call it.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    Me.lObjStatus = 0
    Me.lEDIObjFieldID = -1
    Me.lEDIObjectID = -1
    Me.lEDIFieldType = 0
    Me.strEDIFieldNote = ""
    Me.lMatchColIdx = 0
    Me.lDataType = 0
    Me.strMTMatchSQL = ""
    Me.strFieldCvtScript = ""
    Me.strFieldDefValue = ""
    Me.lMustFlag = 0
    Me.strObjPropertyName = ""
    Me.strFieldName = ""
    Me.lDuplicateType = 0
    Me.strDuplicateChkSQL = ""
    Me.lOverWriteFlag = 0
    Me.lValidFlag = 0
  End Sub
  Private Sub SetDefaultNew()
    ClearData()
  End Sub
  ''' <summary>
  ''' Only SAVED moves, to CHANGED; a NEW object stays NEW so it still inserts, and CHANGED is never
  ''' reverted. Example: after a load (SAVED), MustFlag 0 to 1 gives CHANGED, and setting it back to
  ''' 0 keeps CHANGED, so SaveToDB still runs the update.
  ''' </summary>
  Private Sub ChangeObjStatus()
    '根据对象当前状态变更相应的状态值
    Select Case Me.lObjStatus
      Case SysObjStatusConstants.OBJ_NEW
        'do nothing
      Case SysObjStatusConstants.OBJ_CHANGED
        'do nothing
      Case SysObjStatusConstants.OBJ_SAVED
        Me.lObjStatus = SysObjStatusConstants.OBJ_CHANGED
      Case SysObjStatusConstants.OBJ_DELETED
        'do nothing
    End Select
  End Sub

End Class
