' Maps one row of the SystemSet table, keyed by SetIndex, onto an object that loads, inserts,
' updates and deletes itself through G_objService. A status field drives saving: ClearData and
' Delete leave the object New, a successful load or save leaves it Load, and a changed
' description, value, edit flag or note moves Load to NeedUpdate. SaveToDB picks INSERT or UPDATE
' from that status. Failures return False and leave text in ErrorMessage.
Imports ADODB
Imports Fennoza.CalvoBex.SysConst
Imports CalvoBex.SysConst.SysObjStatusConstants
Public Class SystemSet
  Inherits CalvoBex.SysBaseCargo
  Private lObjStatus As SysObjStatusConstants
  ''' <summary>
  ''' Error paths append to this text and no public method clears it first, so it can still hold
  ''' messages from earlier calls.
  ''' </summary>
  Private strErrorMsg As String

  Private lSetIndex As Integer
  Private strSetDescription As String
  Private strSetValue As String
  Private lEditFlag As Integer
  Private strSetNote As String

  Public Sub New()
    SetDefaultNew()
  End Sub
  ''' <summary>
  ''' Every database method here goes through G_objService; it is assigned only when the given
  ''' service reports a live connection, otherwise the previous service stays.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function
  Public Property ObjStatus() As SysObjStatusConstants
    Get
      ObjStatus = lObjStatus
    End Get
    Set(ByVal Value As SysObjStatusConstants)
      ' Writes the status directly without ChangeObjStatus, so a caller can force NeedUpdate or
      ' New before SaveToDB.
      If Not lObjStatus = Value Then
        lObjStatus = Value
      End If
    End Set
  End Property
  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property
  Public Property SetIndex() As Integer
    Get
      SetIndex = lSetIndex
    End Get
    Set(ByVal Value As Integer)
      ' Does not call ChangeObjStatus, so changing only the index of a loaded object leaves it in
      ' Load and SaveToDB writes nothing.
      lSetIndex = Value
    End Set
  End Property
  Public Property SetDescription() As String
    Get
      SetDescription = strSetDescription
    End Get
    Set(ByVal Value As String)
      If Not strSetDescription = Value Then
        strSetDescription = Value
        ' Only a real change marks a loaded object for update; assigning the same text keeps it in
        ' Load.
        ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property SetValue() As String
    Get
      SetValue = strSetValue
    End Get
    Set(ByVal Value As String)
      If Not strSetValue = Value Then
        strSetValue = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property EditFlag() As Integer
    Get
      EditFlag = lEditFlag
    End Get
    Set(ByVal Value As Integer)
      If Not lEditFlag = Value Then
        lEditFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  Public Property SetNote() As String
    Get
      SetNote = strSetNote
    End Get
    Set(ByVal Value As String)
      If Not strSetNote = Value Then
        strSetNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo Err
    ' With no key given, the current index is used: after ClearData that is 0, so LoadFromDB()
    ' queries SetIndex = 0.
    If lKey < 0 Then lKey = lSetIndex
    If lKey < 0 Then
      ' Returns False without setting any error message.
      Exit Function
    End If
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      ' A missing row also jumps to Err, which clears the object and resets it to New with index
      ' 0.
      If Not LoadDataFromDB(lKey) Then GoTo Err
      lSetIndex = lKey
      LoadFromDB = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo Err
    End If
    lObjStatus = ObjStatusLoad
    Exit Function
Err:
    ClearData()
    strErrorMsg += ErrorToString()
    LoadFromDB = False
  End Function
  Public Function SaveToDB() As Boolean
    On Error GoTo Err
    Dim strSQL As String
    If G_objService.DB_IsConnect Then
      ' New inserts, NeedUpdate updates, Load already matches the row and succeeds without SQL;
      ' any other status fails.
      Select Case lObjStatus
        Case ObjStatusNew
          strSQL = GetInsertSQL()
          ' SetIndex is entered, not an identity: the insert's own result tells success.
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = ObjStatusLoad
            SaveToDB = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo Err
          End If
        Case ObjStatusNeedUpdate
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = ObjStatusLoad
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo Err
          End If
        Case ObjStatusLoad
          SaveToDB = True
        Case Else
          strErrorMsg = "当前对象状态错误!"
          GoTo Err
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo Err
    End If
    Exit Function
Err:
    strErrorMsg += ErrorToString()
    SaveToDB = False
  End Function
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo Err
    Dim strSQL As String
    If lKey < 0 Then lKey = lSetIndex
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If
    Delete = False
    If G_objService.DB_IsConnect Then
      ' The key is an Integer, so it is concatenated unquoted.
      strSQL = "Delete From SystemSet Where SetIndex= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        lObjStatus = ObjStatusNew
        Delete = True
      Else
        strErrorMsg = "删除数据错误!"
        GoTo Err
      End If
      Delete = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo Err
    End If
    ' After a delete the object is reset to defaults, ready to be filled and inserted as a new
    ' row.
    ClearData()
    Exit Function
Err:
    strErrorMsg += ErrorToString()
    Delete = False
  End Function
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    Dim objRcd As Recordset
    Dim strSQL As String
    On Error GoTo Err
    strSQL = "Select * From SystemSet Where SetIndex = " & lKey
    objRcd = G_objService.DB_ExecSelectSQL(strSQL, False)
    With objRcd
      ' No matching row: report False and close the recordset before leaving.
      If .EOF Then
        LoadDataFromDB = False
        .Close()
        Exit Function
      End If
      LoadDataFromDB = True
      lSetIndex = G_objService.SB_MyVal(.Fields("SetIndex").Value)
      strSetDescription = G_objService.SB_MyTrim(.Fields("SetDescription").Value)
      strSetValue = G_objService.SB_MyTrim(.Fields("SetValue").Value)
      lEditFlag = G_objService.SB_MyVal(.Fields("EditFlag").Value)
      strSetNote = G_objService.SB_MyTrim(.Fields("SetNote").Value)

    End With
    objRcd.Close()
    Exit Function
Err:
    strErrorMsg += ErrorToString()
    ' Closes the recordset only if it was created and is still open.
    If Not objRcd Is Nothing AndAlso (objRcd.State And ObjectStateEnum.adStateOpen) <> 0 Then objRcd.Close()
    LoadDataFromDB = False
  End Function
  Private Function GetUpdateSQL() As String
    Dim strSQL As String

    strSQL = "Update SystemSet Set "
    ' Text columns are passed through SB_FormatSQLString and wrapped in single quotes; numeric
    ' columns are concatenated as is.
    strSQL = strSQL & "SetDescription='" & G_objService.SB_FormatSQLString(strSetDescription) & "',"
    strSQL = strSQL & "SetValue='" & G_objService.SB_FormatSQLString(strSetValue) & "',"
    strSQL = strSQL & "EditFlag=" & lEditFlag & ","
    strSQL = strSQL & "SetNote='" & G_objService.SB_FormatSQLString(strSetNote) & "'"
    ' With index 3 and EditFlag 1 the statement ends "EditFlag=1,SetNote='…' Where SetIndex=3".
    strSQL = strSQL & " Where SetIndex=" & lSetIndex
    GetUpdateSQL = strSQL
  End Function
  Private Function GetInsertSQL() As String
    Dim strSQL As String
    strSQL = "Insert Into SystemSet ("
    strSQL = strSQL & "SetIndex,"
    strSQL = strSQL & "SetDescription,"
    strSQL = strSQL & "SetValue,"
    strSQL = strSQL & "EditFlag,"
    strSQL = strSQL & "SetNote"
    strSQL = strSQL & ") Values("
    ' The index comes from the caller and is written explicitly into the INSERT.
    strSQL = strSQL & lSetIndex & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSetDescription) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSetValue) & "',"
    strSQL = strSQL & lEditFlag & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSetNote) & "'"
    strSQL = strSQL & ")"
    GetInsertSQL = strSQL
  End Function
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    lObjStatus = ObjStatusNew
    lSetIndex = 0
    strSetDescription = ""
    strSetValue = ""
    ' A fresh record starts with EditFlag 1 and index 0, and with status New, so the next SaveToDB
    ' inserts.
    lEditFlag = 1
    strSetNote = ""
  End Sub
  Private Sub SetDefaultNew()
    ClearData()
  End Sub
  Private Sub ChangeObjStatus()
    ' Only Load becomes NeedUpdate; New stays New so a pending insert is not turned into an
    ' update.
    Select Case lObjStatus
      Case ObjStatusNew
        ' 无需任何动作
      Case ObjStatusNeedUpdate
        ' 无需任何动作
      Case ObjStatusLoad
        lObjStatus = ObjStatusNeedUpdate
      Case ObjStatusDelete
        ' 无需任何动作
    End Select
  End Sub
End Class
