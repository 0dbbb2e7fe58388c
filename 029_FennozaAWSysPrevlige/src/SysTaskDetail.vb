' Maps one row of the SysTaskDetail table onto an object that tracks whether the row must be
' inserted, updated or left alone. SetService attaches a connected SysServer, and every database
' call then goes through it. LoadFromDB fills the fields from a row, SaveToDB writes them back,
' Delete removes a row, and CopyFromDB turns a row into an unsaved duplicate. The status field
' drives SaveToDB. Construction, ClearData, Delete, CopyFromDB and a failed load leave it NEW, a
' successful load or save sets INIT, and a property that changes value moves INIT to INIT_CHANGE.
Imports ADODB
Public Class SysTaskDetail
  Inherits CalvoBex.SysBaseCargo
  '设置对象属性
  Sub New()
    ' Every instance starts with the cleared defaults: ids are -1 and the status is NEW, so the
    ' first SaveToDB inserts.
    Call SetDefaultNew()
  End Sub
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    ' The service is taken only when it is connected; on False the service held before, if any,
    ' stays in place.
    If objSvc.DB_IsConnect() Then
      G_objService = objSvc
      Return (True)
    Else
      Return False
    End If
  End Function
  '对象状态
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  ''' <summary>
  ''' Setting this directly skips ChangeObjStatus, so a caller can force the next SaveToDB to
  ''' insert, update or write nothing.
  ''' </summary>
  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      Return lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      If lObjStatus <> Value Then lObjStatus = Value
    End Set
  End Property
  '操作错误提示
  Private strErrorMsg As String
  ''' <summary>
  ''' Holds the text of the last failure. Paths that fail without setting their own text, such as a
  ''' missing row in LoadFromDB, keep the earlier message and only append ErrorToString to it.
  ''' </summary>
  Public ReadOnly Property ErrorMessage() As String
    Get
      Return strErrorMsg
    End Get
  End Property
  '任务种类
  Private lTaskDetailID As Integer
  ''' <summary>
  ''' Unlike the other setters this one does not call ChangeObjStatus, so changing only the key
  ''' never marks a loaded object as changed, yet GetUpdateSQL and Delete then target the new key.
  ''' </summary>
  Public Property TaskDetailID() As Integer
    Get
      Return lTaskDetailID
    End Get
    Set(ByVal Value As Integer)
      lTaskDetailID = Value
    End Set
  End Property
  '任务主ID
  Private lTaskID As Integer
  Public Property TaskID() As Integer
    Get
      Return lTaskID
    End Get
    Set(ByVal Value As Integer)
      ' Each tracked setter writes and marks the object only when the value really differs, so
      ' assigning the same value to a loaded object keeps it INIT and SaveToDB skips the update.
      If lTaskID <> Value Then
        lTaskID = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '开始计算周期类型
  Private lPeroidType As Integer
  Public Property PeroidType() As Integer
    Get
      Return lPeroidType
    End Get
    Set(ByVal Value As Integer)
      If lPeroidType <> Value Then
        lPeroidType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '作业返回结果要求
  Private lResultFlag As Integer
  Public Property ResultFlag() As Integer
    Get
      Return lResultFlag
    End Get
    Set(ByVal Value As Integer)
      If lResultFlag <> Value Then
        lResultFlag = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '执行日类型
  Private lDailyType As Integer
  Public Property DailyType() As Integer
    Get
      Return lDailyType
    End Get
    Set(ByVal Value As Integer)
      If lDailyType <> Value Then
        lDailyType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '每隔时间类型
  Private lTimeUnitType As Integer
  Public Property TimeUnitType() As Integer
    Get
      Return lTimeUnitType
    End Get
    Set(ByVal Value As Integer)
      If lTimeUnitType <> Value Then
        lTimeUnitType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '每隔时间间隔
  Private lInterval As Integer
  Public Property Interval() As Integer
    Get
      Return lInterval
    End Get
    Set(ByVal Value As Integer)
      If lInterval <> Value Then
        lInterval = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '下一次运行时间
  Private dtNextRunDate As Date
  Public Property NextRunDate() As Date
    Get
      Return dtNextRunDate
    End Get
    Set(ByVal Value As Date)
      If dtNextRunDate <> Value Then
        dtNextRunDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '最后一次运行时间
  Private dtLastRunDate As Date
  Public Property LastRunDate() As Date
    Get
      Return dtLastRunDate
    End Get
    Set(ByVal Value As Date)
      If dtLastRunDate <> Value Then
        dtLastRunDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '一天中的时间点
  Private strDailyTime As String
  Public Property DailyTime() As String
    Get
      Return strDailyTime
    End Get
    Set(ByVal Value As String)
      If strDailyTime <> Value Then
        strDailyTime = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '计划是否有效
  Private lValidFlag As Integer
  Public Property ValidFlag() As Integer
    Get
      Return lValidFlag
    End Get
    Set(ByVal Value As Integer)
      If lValidFlag <> Value Then
        lValidFlag = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '工作插件代码
  Private strPlugInName As String
  Public Property PlugInName() As String
    Get
      Return strPlugInName
    End Get
    Set(ByVal Value As String)
      If strPlugInName <> Value Then
        strPlugInName = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '任务运行错误情况
  Private strErrorNote As String
  Public Property ErrorNote() As String
    Get
      Return strErrorNote
    End Get
    Set(ByVal Value As String)
      If strErrorNote <> Value Then
        strErrorNote = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property
  '基本方法
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    ' With no argument the current TaskDetailID is used. If that is still negative, as after
    ' ClearData, the call returns False without touching the fields or the message.
    If lKey < 0 Then lKey = lTaskDetailID
    If lKey < 0 Then Return (False)
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      ' LoadDataFromDB writes the fields directly, bypassing the setters, so the status is not
      ' disturbed before it is set to INIT below.
      If Not LoadDataFromDB(lKey) Then GoTo L1
      ' The key is stored only after a row was found, because LoadDataFromDB does not set it.
      lTaskDetailID = lKey
      LoadFromDB = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
    Exit Function
L1:
    ' Any failure after the key check, including a missing row, wipes all fields and resets the
    ' status to NEW, so a failed load leaves no partly read values behind.
    Call ClearData()
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' Example: an object holding row 42 unedited (INIT) and called with 42 or no key takes the
    ' shortcut below, while one asked for 57 reloads first. Either way it ends with id -1 and NEW,
    ' so the next SaveToDB inserts a new row with the copied values.
    If lKey < 0 Then lKey = lTaskDetailID
    If lKey < 0 Then
      Return (False)
    ElseIf lKey = lTaskDetailID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT Then
      ' The object already holds this row unedited, so no reload is needed. As on the reload path,
      ' the id is dropped.
      lTaskDetailID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Return (True)
    ElseIf Not LoadFromDB(lKey) Then
      Return (False)
    Else
      lTaskDetailID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Return (True)
    End If
  End Function
  Public Function SaveToDB() As Boolean
    On Error GoTo L2
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      ' The status chooses the statement: NEW inserts, INIT_CHANGE updates, INIT writes nothing
      ' and returns True, and any other value, such as DELETE, fails.
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
          strSQL = GetInsertSQL()
          ' The key returned by the insert becomes TaskDetailID. A value of zero or less counts as
          ' a failed insert and leaves the status NEW, so a retry inserts again.
          lTaskDetailID = G_objService.DB_GetInsertID(strSQL, False)
          If lTaskDetailID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
            Return (True)
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L2
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
          strSQL = GetUpdateSQL()
          ' After a successful update the object is INIT again, so a second SaveToDB without edits
          ' does nothing.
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
    ' The key defaults to the current id. When another key is given, that row is deleted, but this
    ' object is still cleared after a successful delete.
    If lKey < 0 Then lKey = lTaskDetailID
    If lKey < 0 Then
      strErrorMsg = "请输入编号!"
      Return (False)
    End If
    Delete = False
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      strSQL = "Delete From SysTaskDetail Where TaskDetailID= " & lKey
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
    ' Success resets every field and sets the id to -1, so the object can be reused as a new
    ' record.
    Call ClearData()
    Exit Function
L1:
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    On Error GoTo L0
    Dim rsTmp As Recordset = Nothing
    ' The key is an Integer, so it is concatenated into the query without quotes.
    rsTmp = G_objService.DB_ExecSelectSQL("Select * From SysTaskDetail Where TaskDetailID = " & lKey, False)
    ' When no row matches, this returns False without setting a message, and LoadFromDB then
    ' clears the object.
    If rsTmp.EOF Then
      rsTmp.Close()
      Return (False)
    End If
    LoadDataFromDB = True
    lTaskID = G_objService.SB_MyVal(rsTmp.Fields("TaskID").Value)
    lPeroidType = G_objService.SB_MyVal(rsTmp.Fields("PeroidType").Value)
    lResultFlag = G_objService.SB_MyVal(rsTmp.Fields("ResultFlag").Value)
    lDailyType = G_objService.SB_MyVal(rsTmp.Fields("DailyType").Value)
    lTimeUnitType = G_objService.SB_MyVal(rsTmp.Fields("TimeUnitType").Value)
    lInterval = G_objService.SB_MyVal(rsTmp.Fields("Interval").Value)
    dtNextRunDate = G_objService.DB_MyDate(rsTmp.Fields("NextRunDate").Value)
    dtLastRunDate = G_objService.DB_MyDate(rsTmp.Fields("LastRunDate").Value)
    strDailyTime = G_objService.SB_MyTrim(rsTmp.Fields("DailyTime").Value)
    lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
    strPlugInName = G_objService.SB_MyTrim(rsTmp.Fields("PlugInName").Value)
    strErrorNote = G_objService.SB_MyTrim(rsTmp.Fields("ErrorNote").Value)
    rsTmp.Close()
    Exit Function
L0:
    ' The recordset is Nothing if the select itself raised, hence the check before closing.
    If Not rsTmp Is Nothing AndAlso rsTmp.State = ObjectStateEnum.adStateOpen Then rsTmp.Close()
    strErrorMsg = (strErrorMsg & ErrorToString)
    Return (False)
  End Function
  Private Function GetUpdateSQL() As String
    Dim strSQL As String
    strSQL = "Update SysTaskDetail Set "
    ' Numbers go in unquoted, strings pass through SB_FormatSQLString inside quotes, and dates are
    ' written as quoted 'yyyy-MM-dd HH:mm:ss' text; for example, the cleared default date becomes
    ' '1900-01-01 00:00:00'.
    strSQL = strSQL & "TaskID=" & lTaskID & ","
    strSQL = strSQL & "PeroidType=" & lPeroidType & ","
    strSQL = strSQL & "ResultFlag=" & lResultFlag & ","
    strSQL = strSQL & "DailyType=" & lDailyType & ","
    strSQL = strSQL & "TimeUnitType=" & lTimeUnitType & ","
    strSQL = strSQL & "Interval=" & lInterval & ","
    strSQL = strSQL & "NextRunDate='" & Format(dtNextRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "LastRunDate='" & Format(dtLastRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "DailyTime='" & G_objService.SB_FormatSQLString(strDailyTime) & "',"
    strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
    strSQL = strSQL & "PlugInName='" & G_objService.SB_FormatSQLString(strPlugInName) & "',"
    strSQL = strSQL & "ErrorNote='" & G_objService.SB_FormatSQLString(strErrorNote) & "'"
    ' The row is chosen by the current TaskDetailID, which therefore has to be the key that was
    ' loaded.
    strSQL = strSQL & " Where TaskDetailID=" & lTaskDetailID
    GetUpdateSQL = strSQL
  End Function
  Private Function GetInsertSQL() As String
    Dim strSQL1 As String
    Dim strSQL2 As String
    strSQL1 = "Insert Into SysTaskDetail ("
    strSQL1 = strSQL1 & "TaskID,"
    strSQL1 = strSQL1 & "PeroidType,"
    strSQL1 = strSQL1 & "ResultFlag,"
    strSQL1 = strSQL1 & "DailyType,"
    strSQL1 = strSQL1 & "TimeUnitType,"
    strSQL1 = strSQL1 & "Interval,"
    strSQL1 = strSQL1 & "NextRunDate,"
    strSQL1 = strSQL1 & "LastRunDate,"
    strSQL1 = strSQL1 & "DailyTime,"
    strSQL1 = strSQL1 & "ValidFlag,"
    strSQL1 = strSQL1 & "PlugInName,"
    strSQL1 = strSQL1 & "ErrorNote"
    strSQL1 = strSQL1 & ") Values("
    ' Values are appended in the same order as the column list above, so adding a column needs a
    ' matching entry in both lists. TaskDetailID is left out, and the insert returns the new key.
    strSQL2 = strSQL2 & lTaskID & ","
    strSQL2 = strSQL2 & lPeroidType & ","
    strSQL2 = strSQL2 & lResultFlag & ","
    strSQL2 = strSQL2 & lDailyType & ","
    strSQL2 = strSQL2 & lTimeUnitType & ","
    strSQL2 = strSQL2 & lInterval & ","
    strSQL2 = strSQL2 & "'" & Format(dtNextRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL2 = strSQL2 & "'" & Format(dtLastRunDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strDailyTime) & "',"
    strSQL2 = strSQL2 & lValidFlag & ","
    strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strPlugInName) & "',"
    strSQL2 = strSQL2 & "'" & G_objService.SB_FormatSQLString(strErrorNote) & "'"
    strSQL1 = strSQL1 & strSQL2 & ")"
    GetInsertSQL = strSQL1
  End Function
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    ' Ids, types and flags default to -1, Interval to 0, both dates to 1900-01-01 and the strings
    ' to empty; the status is NEW, so a following SaveToDB inserts.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
    lTaskDetailID = -1
    lTaskID = -1
    lPeroidType = -1
    lResultFlag = -1
    lDailyType = -1
    lTimeUnitType = -1
    lInterval = 0
    dtNextRunDate = CDate("1900-01-01")
    dtLastRunDate = CDate("1900-01-01")
    strDailyTime = ""
    lValidFlag = -1
    strPlugInName = ""
    strErrorNote = ""
  End Sub
  Private Sub SetDefaultNew()
    Call ClearData()
  End Sub
  Private Sub ChangeObjStatus()
    ' Only INIT changes, to INIT_CHANGE. NEW stays NEW, so an unsaved object is still inserted,
    ' and INIT_CHANGE and DELETE are left as they are.
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_NEW
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_INIT_CHANGE
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJSTATUS_DELETE
    End Select
  End Sub
End Class
