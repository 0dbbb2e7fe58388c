' Holds one row of the MyOut table as an in-memory record. It loads the row by OutID, tracks edits
' through an object status, and writes the row back with an INSERT or UPDATE built as SQL text.
' Property setters move a loaded record to ObjToBeUpdate through ChangeObjStatus, and SaveToDB
' then picks the statement from that status. All database work goes through the shared
' G_objService, which has to be assigned, for example by SetService, before any load, save, delete
' or OverOut call. OverOut is separate from the record cycle: it stamps the finish or check fields
' of any row by ID with a direct update.
Option Strict Off
Option Explicit On

Imports ADODB

Public Class MyOut

  ''' <summary>
  ''' Decides what SaveToDB does: ObjIsNew inserts, ObjToBeUpdate updates, ObjLoaded writes nothing,
  ''' and any other value is rejected.
  ''' </summary>
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  ''' <summary>
  ''' Failures append to this text and no method here clears it, so earlier messages stay in front
  ''' of later ones.
  ''' </summary>
  Private strErrorMsg As String
  ''' <summary>
  ''' -1 means the object has no row. LoadFromDB and a successful insert set it to a real key.
  ''' </summary>
  Private lOutID As Integer
  Private strMakingPersonNo As String
  Private dtMakingDate As System.DateTime
  Private dtOutDate As System.DateTime
  Private strOutTime As String
  Private dtBackDate As System.DateTime
  Private strBackTime As String
  Private strAbstract As String
  Private strOutNote As String
  Private lOverFlag As Integer
  Private dtOverDate As System.DateTime
  Private strOverPersonNo As String
  Private lOutType As Integer
  Private strOutPersonNo As String
  Private lCheckFlag As Integer
  Private dtCheckDate As System.DateTime
  Private strCheckPersonNo As String
  Private cOutCount As Decimal
  Private lOutCountType As Integer
  Private cShowType As Decimal

  ''' <summary>
  ''' ClearData, through SetDefaultNew, starts every new object as ObjIsNew with OutID -1, empty
  ''' strings, zero numbers and 1900-01-01 dates.
  ''' </summary>
  Public Sub New()
    SetDefaultNew()
  End Sub

  ''' <summary>
  ''' The service is shared by every method here. A disconnected service is refused, which leaves
  ''' any previously assigned service in place.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function

  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      ObjStatus = lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      ' Assigning the status directly skips ChangeObjStatus, so callers can force SaveToDB to
      ' insert, update or skip.
      If lObjStatus <> Value Then
        lObjStatus = Value
      End If
    End Set
  End Property

  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property

  Public Property OutID() As Integer
    Get
      OutID = lOutID
    End Get
    Set(ByVal Value As Integer)
      lOutID = Value
    End Set
  End Property

  Public Property MakingPersonNo() As String
    Get
      MakingPersonNo = strMakingPersonNo
    End Get
    Set(ByVal Value As String)
      ' Each setter below acts only on a real change and then calls ChangeObjStatus. Assigning the
      ' current value leaves a loaded record ObjLoaded. Under VB string comparison, Nothing equals
      ' an empty string, so it also counts as no change.
      If strMakingPersonNo <> Value Then
        strMakingPersonNo = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property MakingDate() As DateTime
    Get
      MakingDate = dtMakingDate
    End Get
    Set(ByVal Value As DateTime)
      If dtMakingDate <> Value Then
        dtMakingDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutDate() As DateTime
    Get
      OutDate = dtOutDate
    End Get
    Set(ByVal Value As DateTime)
      If dtOutDate <> Value Then
        dtOutDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutTime() As String
    Get
      OutTime = strOutTime
    End Get
    Set(ByVal Value As String)
      If strOutTime <> Value Then
        strOutTime = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property BackDate() As DateTime
    Get
      BackDate = dtBackDate
    End Get
    Set(ByVal Value As DateTime)
      If dtBackDate <> Value Then
        dtBackDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property BackTime() As String
    Get
      BackTime = strBackTime
    End Get
    Set(ByVal Value As String)
      If strBackTime <> Value Then
        strBackTime = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Abstract() As String
    Get
      Abstract = strAbstract
    End Get
    Set(ByVal Value As String)
      If strAbstract <> Value Then
        strAbstract = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutNote() As String
    Get
      OutNote = strOutNote
    End Get
    Set(ByVal Value As String)
      If strOutNote <> Value Then
        strOutNote = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OverFlag() As Integer
    Get
      OverFlag = lOverFlag
    End Get
    Set(ByVal Value As Integer)
      If lOverFlag <> Value Then
        lOverFlag = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OverDate() As DateTime
    Get
      OverDate = dtOverDate
    End Get
    Set(ByVal Value As DateTime)
      If dtOverDate <> Value Then
        dtOverDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OverPersonNo() As String
    Get
      OverPersonNo = strOverPersonNo
    End Get
    Set(ByVal Value As String)
      If strOverPersonNo <> Value Then
        strOverPersonNo = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutType() As Integer
    Get
      OutType = lOutType
    End Get
    Set(ByVal Value As Integer)
      If lOutType <> Value Then
        lOutType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutPersonNo() As String
    Get
      OutPersonNo = strOutPersonNo
    End Get
    Set(ByVal Value As String)
      If strOutPersonNo <> Value Then
        strOutPersonNo = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CheckFlag() As Integer
    Get
      CheckFlag = lCheckFlag
    End Get
    Set(ByVal Value As Integer)
      If lCheckFlag <> Value Then
        lCheckFlag = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CheckDate() As DateTime
    Get
      CheckDate = dtCheckDate
    End Get
    Set(ByVal Value As DateTime)
      If dtCheckDate <> Value Then
        dtCheckDate = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CheckPersonNo() As String
    Get
      CheckPersonNo = strCheckPersonNo
    End Get
    Set(ByVal Value As String)
      If strCheckPersonNo <> Value Then
        strCheckPersonNo = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutCount() As Decimal
    Get
      OutCount = cOutCount
    End Get
    Set(ByVal Value As Decimal)
      If cOutCount <> Value Then
        cOutCount = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property OutCountType() As Integer
    Get
      OutCountType = lOutCountType
    End Get
    Set(ByVal Value As Integer)
      If lOutCountType <> Value Then
        lOutCountType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ShowType() As Decimal
    Get
      ShowType = cShowType
    End Get
    Set(ByVal Value As Decimal)
      If cShowType <> Value Then
        cShowType = Value
        Call ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Defaults to the object's own OutID. If both keys are negative it returns False without setting
  ''' a message. Any failure runs ClearData, which discards the current field values and unsaved
  ''' edits.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

    On Error GoTo L1
    If lKey < 0 Then lKey = lOutID
    If lKey < 0 Then
      LoadFromDB = False
      Exit Function
    End If

    LoadFromDB = False
    ' The connection is checked before querying. A missing row makes LoadDataFromDB return False,
    ' and that path is also routed through the cleanup at L1.
    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(lKey) Then
        lOutID = lKey
        LoadFromDB = True
      Else
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    ' Fields were filled directly, not through the setters, so the status is set here and only
    ' after a successful read.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
    Exit Function

L1:
    ClearData()
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
    Exit Function

  End Function

  ''' <summary>
  ''' Reads a row as a template and then turns the object into an unsaved record with OutID -1 and
  ''' ObjIsNew. The next SaveToDB therefore inserts a copy instead of updating the source row.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

    If lKey < 0 Then lKey = lOutID
    If lKey < 0 Then
      CopyFromDB = False
      Exit Function
    End If

    ' The same row is already loaded and unedited, so it is not read again. OutID is cleared as
    ' in the other branch.
    If lKey = lOutID And (lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded) Then
      lOutID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
      CopyFromDB = True
      Exit Function
    End If

    ' No error handler is needed here because LoadFromDB traps its own errors. On failure the
    ' object has already been cleared by LoadFromDB.
    If LoadFromDB(lKey) Then
      lOutID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If
    Exit Function

  End Function

  ''' <summary>
  ''' For example, a new object inserts and takes the returned ID. A loaded object with one edited
  ''' field sends a full-row UPDATE. An unedited loaded object returns True without any SQL.
  ''' </summary>
  Public Function SaveToDB() As Boolean

    On Error GoTo L1
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
          strSQL = GetInsertSQL()
          ' The returned ID is stored before it is checked, so after a failed insert OutID holds
          ' the non-positive value that came back.
          lOutID = G_objService.DB_GetInsertID(strSQL, False)
          If lOutID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
            SaveToDB = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjToBeUpdate
          strSQL = GetUpdateSQL()
          ' The UPDATE targets the row named by lOutID, which GetUpdateSQL embeds in its WHERE
          ' clause.
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
          SaveToDB = True
        Case Else
          strErrorMsg = "当前对象状态错误!"
          GoTo L1
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    Exit Function

' The status is left unchanged on failure, so calling SaveToDB again retries the same insert or
' update.
L1:
    strErrorMsg = strErrorMsg & ErrorToString()
    SaveToDB = False
    Exit Function

  End Function

  ''' <summary>
  ''' Without a key this uses OutID. After success this object is cleared when the deleted row was
  ''' its own.
  ''' </summary>
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

    ' The key is an Integer concatenated into the statement, so the DELETE text only ever holds a
    ' number.
    On Error GoTo L1
    If lKey < 0 Then lKey = lOutID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    Delete = False
    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      strSQL = "Delete From MyOut Where OutID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        ' Deleting some other row by key leaves this object's fields and status untouched. Only
        ' its own row resets it here and through ClearData below.
        If lKey = lOutID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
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

    If lKey = lOutID Then ClearData()
    Exit Function

L1:
    strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
    Exit Function

  End Function

  ''' <summary>
  ''' Runs one SELECT on the key and copies each column into its field. The service helpers convert
  ''' text, dates and numbers, and assigning the fields directly bypasses the setters. A missing row
  ''' returns False and adds no message. lOutID is not touched; LoadFromDB sets it.
  ''' </summary>
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

    On Error GoTo L0
    Dim rsTemp As ADODB.Recordset
    rsTemp = G_objService.DB_ExecSelectSQL("Select * From MyOut Where OutID = " & lKey, False)
    With rsTemp
      If .EOF Then
        LoadDataFromDB = False
        .Close()
        Exit Function
      End If
      ' True is set before the columns are read, so a conversion error jumps to L0, which resets
      ' the result to False.
      LoadDataFromDB = True
      strMakingPersonNo = G_objService.SB_MyTrim(.Fields("MakingPersonNo").Value)
      dtMakingDate = G_objService.DB_MyDate(.Fields("MakingDate").Value)
      dtOutDate = G_objService.DB_MyDate(.Fields("OutDate").Value)
      strOutTime = G_objService.SB_MyTrim(.Fields("OutTime").Value)
      dtBackDate = G_objService.DB_MyDate(.Fields("BackDate").Value)
      strBackTime = G_objService.SB_MyTrim(.Fields("BackTime").Value)
      strAbstract = G_objService.SB_MyTrim(.Fields("Abstract").Value)
      strOutNote = G_objService.SB_MyTrim(.Fields("OutNote").Value)
      lOverFlag = G_objService.SB_MyVal(.Fields("OverFlag").Value)
      dtOverDate = G_objService.DB_MyDate(.Fields("OverDate").Value)
      strOverPersonNo = G_objService.SB_MyTrim(.Fields("OverPersonNo").Value)
      lOutType = G_objService.SB_MyVal(.Fields("OutType").Value)
      strOutPersonNo = G_objService.SB_MyTrim(.Fields("OutPersonNo").Value)
      lCheckFlag = G_objService.SB_MyVal(.Fields("CheckFlag").Value)
      dtCheckDate = G_objService.DB_MyDate(.Fields("CheckDate").Value)
      strCheckPersonNo = G_objService.SB_MyTrim(.Fields("CheckPersonNo").Value)
      cOutCount = G_objService.SB_MyVal(.Fields("OutCount").Value)
      lOutCountType = G_objService.SB_MyVal(.Fields("OutCountType").Value)
      cShowType = G_objService.SB_MyVal(.Fields("ShowType").Value)
      .Close()
    End With

    Exit Function

L0:
    strErrorMsg = strErrorMsg & ErrorToString()
    ' The recordset is closed only if it exists and is still open, because the error may come
    ' before or after the open.
    If Not rsTemp Is Nothing AndAlso rsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTemp.Close()
    LoadDataFromDB = False
    Exit Function

  End Function

  ''' <summary>
  ''' Writes every column, not only the changed ones, keyed on lOutID. Strings go through
  ''' SB_FormatSQLString inside quotes, dates are formatted as 'yyyy-MM-dd HH:mm:ss', and numbers
  ''' are appended bare. For example, OutID 42 with OverFlag 1 yields "...OverFlag=1,... Where
  ''' OutID=42".
  ''' </summary>
  Private Function GetUpdateSQL() As String

    Dim strSQL As String
    strSQL = "Update MyOut Set "
    strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
    strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "OutDate='" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "OutTime='" & G_objService.SB_FormatSQLString(strOutTime) & "',"
    strSQL = strSQL & "BackDate='" & Format(dtBackDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "BackTime='" & G_objService.SB_FormatSQLString(strBackTime) & "',"
    strSQL = strSQL & "Abstract='" & G_objService.SB_FormatSQLString(strAbstract) & "',"
    strSQL = strSQL & "OutNote='" & G_objService.SB_FormatSQLString(strOutNote) & "',"
    strSQL = strSQL & "OverFlag=" & lOverFlag & ","
    strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
    strSQL = strSQL & "OutType=" & lOutType & ","
    strSQL = strSQL & "OutPersonNo='" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"
    strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
    strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
    strSQL = strSQL & "OutCount=" & cOutCount & ","
    strSQL = strSQL & "OutCountType=" & lOutCountType & ","
    strSQL = strSQL & "ShowType=" & cShowType & ""
    strSQL = strSQL & " Where OutID=" & lOutID
    GetUpdateSQL = strSQL
    Exit Function

  End Function

  ''' <summary>
  ''' The column list and the value list are matched by position, so a new column has to be added at
  ''' the same place in both. OutID is left out, and SaveToDB takes it from DB_GetInsertID.
  ''' </summary>
  Private Function GetInsertSQL() As String

    Dim strSQL As String
    strSQL = "Insert Into MyOut ("
    strSQL = strSQL & "MakingPersonNo,"
    strSQL = strSQL & "MakingDate,"
    strSQL = strSQL & "OutDate,"
    strSQL = strSQL & "OutTime,"
    strSQL = strSQL & "BackDate,"
    strSQL = strSQL & "BackTime,"
    strSQL = strSQL & "Abstract,"
    strSQL = strSQL & "OutNote,"
    strSQL = strSQL & "OverFlag,"
    strSQL = strSQL & "OverDate,"
    strSQL = strSQL & "OverPersonNo,"
    strSQL = strSQL & "OutType,"
    strSQL = strSQL & "OutPersonNo,"
    strSQL = strSQL & "CheckFlag,"
    strSQL = strSQL & "CheckDate,"
    strSQL = strSQL & "CheckPersonNo,"
    strSQL = strSQL & "OutCount,"
    strSQL = strSQL & "OutCountType,"
    strSQL = strSQL & "ShowType"
    strSQL = strSQL & ") Values("
    ' Field order here follows the column list above. A cleared date such as dtMakingDate is sent
    ' as '1900-01-01 00:00:00'.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
    strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & Format(dtOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutTime) & "',"
    strSQL = strSQL & "'" & Format(dtBackDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBackTime) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAbstract) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutNote) & "',"
    strSQL = strSQL & lOverFlag & ","
    strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
    strSQL = strSQL & lOutType & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOutPersonNo) & "',"
    strSQL = strSQL & lCheckFlag & ","
    strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
    strSQL = strSQL & cOutCount & ","
    strSQL = strSQL & lOutCountType & ","
    strSQL = strSQL & cShowType & ""
    strSQL = strSQL & ")"
    GetInsertSQL = strSQL
    Exit Function

  End Function

  ''' <summary>
  ''' Returns the object to the state of a fresh record: ObjIsNew, OutID -1 and default values. It
  ''' is called by the constructor, by a failed LoadFromDB and by Delete of the object's own row.
  ''' strErrorMsg is left as it is.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
    lOutID = -1
    strMakingPersonNo = ""
    ' Option Strict Off lets the string literal convert implicitly to the Date field.
    dtMakingDate = "1900-01-01"
    dtOutDate = "1900-01-01"
    strOutTime = ""
    dtBackDate = "1900-01-01"
    strBackTime = ""
    strAbstract = ""
    strOutNote = ""
    lOverFlag = 0
    dtOverDate = "1900-01-01"
    strOverPersonNo = ""
    lOutType = 0
    strOutPersonNo = ""
    lCheckFlag = 0
    dtCheckDate = "1900-01-01"
    strCheckPersonNo = ""
    cOutCount = 0
    lOutCountType = 0
    cShowType = 0
  End Sub

  Private Sub SetDefaultNew()
    Call ClearData()
    Exit Sub

  End Sub

  ''' <summary>
  ''' Only ObjLoaded moves to ObjToBeUpdate. A new record stays new, so it is still inserted, and an
  ''' ObjDirty record stays ObjDirty, which SaveToDB rejects.
  ''' </summary>
  Private Sub ChangeObjStatus()
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew
      Case CalvoBex.SysConst.SysObjStatusConstants.ObjToBeUpdate
      Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjToBeUpdate
      Case CalvoBex.SysConst.SysObjStatusConstants.ObjDirty
    End Select

  End Sub

  ''' <summary>
  ''' Stamps a row by ID without loading it. lOprate 1 sets OverFlag, OverDate and OverPersonNo, and
  ''' 2 sets CheckFlag, CheckDate and CheckPersonNo, using the current time and the text of
  ''' LG_GetParaStr(101). It returns False for lOprate 0, for an object not in ObjIsNew, for an ID
  ''' of 0 or less, and for any other lOprate value.
  ''' </summary>
  Public Function OverOut(ByVal lOprate As Integer, ByVal lMyOutID As Integer) As Boolean
    Dim strSQL As String
    strSQL = ""
    OverOut = False
    If lOprate = 0 Then Exit Function
    ' This object's fields are never changed. The guard only lets a new or cleared instance issue
    ' the update.
    If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.ObjIsNew Then Exit Function
    If lMyOutID > 0 Then
      Select Case lOprate
        ' The "And OverFlag=0" and "And CheckFlag=0" conditions make a repeated call leave the
        ' first stamp's date and person in place.
        Case 1
          '审核完成
          strSQL = "Update MyOut Set OverFlag=1,OverDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where (OutID=" & lMyOutID & ") And OverFlag=0"

        Case 2
          '保安核收
          strSQL = "Update MyOut Set CheckFlag=1,CheckDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where (OutID=" & lMyOutID & ") And CheckFlag=0"

      End Select
      ' An unknown lOprate leaves strSQL empty, so nothing is executed and OverOut stays False.
      If Len(strSQL) > 0 Then
        OverOut = G_objService.DB_ExecUpdateSQL(strSQL, False)
      End If
    End If

    Exit Function

  End Function

End Class
