' Maps one row of the SysTaskToPerson table onto an object with the same status-driven save cycle
' as SysTaskDetail. The row holds a task id, a person number, a person type, a send-to name and
' OverFlag. SetService attaches the connected SysServer used by every database call. LoadFromDB
' reads a row and marks it INIT, the setters move INIT to INIT_CHANGE, and SaveToDB inserts for
' NEW, updates for INIT_CHANGE and skips INIT. A successful CopyFromDB or Delete ends with an
' unsaved NEW object: the first keeps the copied values, the second clears them.
Imports ADODB
Public Class SysTaskToPerson
  Inherits CalvoBex.SysBaseCargo
  '设置对象属性
  Sub New()
    Call SetDefaultNew()
  End Sub
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    ' Only a connected service is taken; otherwise the earlier one is kept and False is returned.
    If objSvc.DB_IsConnect() Then
      G_objService = objSvc
      Return (True)
    Else
      Return False
    End If
  End Function
  '对象状态
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      Return lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      ' A direct assignment bypasses ChangeObjStatus and so decides what the next SaveToDB does.
      If lObjStatus <> Value Then lObjStatus = Value
    End Set
  End Property
  '操作错误提示
  Private strErrorMsg As String
  Public ReadOnly Property ErrorMessage() As String
    Get
      Return strErrorMsg
    End Get
  End Property
  '参加任务的对象种类
  Private lTaskToPersonID As Integer
  ''' <summary>
  ''' The key setter does not mark the object changed; it only decides which row GetUpdateSQL and a
  ''' keyless Delete target.
  ''' </summary>
  Public Property TaskToPersonID() As Integer
    Get
      Return lTaskToPersonID
    End Get
    Set(ByVal Value As Integer)
      lTaskToPersonID = Value
    End Set
  End Property
  '任务主ID
  Private lTaskID As Integer
  Public Property TaskID() As Integer
    Get
      Return lTaskID
    End Get
    Set(ByVal Value As Integer)
      ' As with every tracked setter, a change is recorded only when the value differs, so
      ' assigning a loaded value again keeps the object INIT.
      If lTaskID <> Value Then
        lTaskID = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '接收资料的人员编号
  Private strToPersonNo As String
  Public Property ToPersonNo() As String
    Get
      Return strToPersonNo
    End Get
    Set(ByVal Value As String)
      If strToPersonNo <> Value Then
        strToPersonNo = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '接收资料的人员类型
  Private lToPersonType As Integer
  Public Property ToPersonType() As Integer
    Get
      Return lToPersonType
    End Get
    Set(ByVal Value As Integer)
      If lToPersonType <> Value Then
        lToPersonType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '查阅对象
  Private strSendToName As String
  Public Property SendToName() As String
    Get
      Return strSendToName
    End Get
    Set(ByVal Value As String)
      If strSendToName <> Value Then
        strSendToName = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '超越任务权的标志
  Private lOverFlag As Integer
  Public Property OverFlag() As Integer
    Get
      Return lOverFlag
    End Get
    Set(ByVal Value As Integer)
      If lOverFlag <> Value Then
        lOverFlag = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '基本方法
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    ' If the key is still negative after falling back to the current id, the call returns False
    ' without clearing data or setting a message.
    If lKey < 0 Then lKey = lTaskToPersonID
    If lKey < 0 Then Return (False)
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      ' A missing row or a read error sends control to L1, which clears all fields and resets the
      ' status to NEW.
      If Not LoadDataFromDB(lKey) Then GoTo L1
      lTaskToPersonID = lKey
      LoadFromDB = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' This is reached only after a row was read. The status becomes INIT because LoadDataFromDB
    ' filled the fields without the setters.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
    Exit Function
L1:
    Call ClearData()
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' Example: an object holding row 9 in INIT, called with 9 or no key, skips the reload, while
    ' any other key reloads first. Both paths end with id -1 and NEW, so SaveToDB inserts a copy.
    If lKey < 0 Then lKey = lTaskToPersonID
    If lKey < 0 Then
      Return (False)
    ElseIf lKey = lTaskToPersonID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT Then
      ' The object already holds this row unedited, so no reload is needed. As on the reload
      ' path, the id is dropped.
      lTaskToPersonID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Return (True)
    ElseIf Not LoadFromDB(lKey) Then
      Return (False)
    Else
      lTaskToPersonID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Return (True)
    End If
  End Function
  Public Function SaveToDB() As Boolean
    On Error GoTo L2
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      ' NEW inserts, INIT_CHANGE updates, INIT is already saved and returns True, and anything
      ' else fails.
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
          strSQL = GetInsertSQL()
          ' The key returned by the insert becomes the id. Zero or less is treated as failure, and
          ' the status stays NEW.
          lTaskToPersonID = G_objService.DB_GetInsertID(strSQL, False)
          If lTaskToPersonID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
            Return (True)
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L2
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
            Return (True)
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L2
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
          Return (True)
        Case Else
          strErrorMsg = "当前对象状态错误!"
          GoTo L2
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L2
    End If
    Exit Function
L2:
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    If lKey < 0 Then lKey = lTaskToPersonID
    If lKey < 0 Then
      strErrorMsg = "请输入编号!"
      Return (False)
    End If
    Delete = False
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      ' The given key is deleted even if it is not the loaded one, and on success this object is
      ' cleared regardless.
      strSQL = "Delete From SysTaskToPerson Where TaskToPersonID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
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
    Call ClearData()
    Exit Function
L1:
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  '自定义方法
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    On Error GoTo L0
    Dim rsTmp As Recordset = Nothing
    rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysTaskToPerson Where TaskToPersonID = " & lKey, False)
    ' When no row matches, this returns False with no message of its own.
    If rsTmp.EOF Then
      rsTmp.Close()
      Return (False)
    End If
    LoadDataFromDB = True
    lTaskID = G_objService.SB_MyVal(rsTmp.Fields("TaskID").Value)
    strToPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("ToPersonNo").Value)
    lToPersonType = G_objService.SB_MyVal(rsTmp.Fields("ToPersonType").Value)
    strSendToName = G_objService.SB_MyTrim(rsTmp.Fields("SendToName").Value)
    lOverFlag = G_objService.SB_MyVal(rsTmp.Fields("OverFlag").Value)
    rsTmp.Close()
    Exit Function
L0:
    ' The recordset is closed only if it was created and is still open.
    If Not rsTmp Is Nothing AndAlso rsTmp.State = ObjectStateEnum.adStateOpen Then rsTmp.Close()
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Private Function GetUpdateSQL() As String
    Dim strSQL As String
    strSQL = "Update SysTaskToPerson Set "
    ' Text values pass through SB_FormatSQLString and are quoted, while TaskID, ToPersonType and
    ' OverFlag go in unquoted.
    strSQL = strSQL & "TaskID=" & lTaskID & ","
    strSQL = strSQL & "ToPersonNo='" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
    strSQL = strSQL & "ToPersonType=" & lToPersonType & ","
    strSQL = strSQL & "SendToName='" & G_objService.SB_FormatSQLString(strSendToName) & "',"
    strSQL = strSQL & "OverFlag=" & lOverFlag & ""
    ' The update targets the current TaskToPersonID, so that key has to match the loaded row.
    strSQL = strSQL & " Where TaskToPersonID=" & lTaskToPersonID
    GetUpdateSQL = strSQL
  End Function
  Private Function GetInsertSQL() As String
    Dim strSQL1 As String
    Dim strSQL2 As String
    strSQL1 = "Insert Into SysTaskToPerson ("
    strSQL1 = strSQL1 & "TaskID,"
    strSQL1 = strSQL1 & "ToPersonNo,"
    strSQL1 = strSQL1 & "ToPersonType,"
    strSQL1 = strSQL1 & "SendToName,"
    strSQL1 = strSQL1 & "OverFlag"
    strSQL1 = strSQL1 & ") Values("
    ' Values follow the column order above, and TaskToPersonID is omitted so the insert yields a
    ' new key.
    strSQL2 = strSQL2 & lTaskID & ","
    strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strToPersonNo) & "',"
    strSQL2 = strSQL2 & lToPersonType & ","
    strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strSendToName) & "',"
    strSQL2 = strSQL2 & lOverFlag & ""
    strSQL1 = strSQL1 & strSQL2 & ")"
    GetInsertSQL = strSQL1
  End Function
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    ' Here ToPersonType and OverFlag default to 0 rather than -1, while both ids default to -1 and
    ' the status to NEW.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
    lTaskToPersonID = -1
    lTaskID = -1
    strToPersonNo = ""
    lToPersonType = 0
    strSendToName = ""
    lOverFlag = 0
  End Sub
  Private Sub SetDefaultNew()
    Call ClearData()
  End Sub
  Private Sub ChangeObjStatus()
    ' Only INIT becomes INIT_CHANGE. NEW keeps its insert on the next save, and the other states
    ' are left unchanged.
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DELETE
    End Select
  End Sub
End Class
