''' <summary>
''' Holds one vehicle's GPS position row from the SysGPS table and keeps it in step with the
''' database through a status flag. LoadFromDB reads a row by GPSID and marks the object Update; a
''' business setter that changes a value moves Update to Modify; SaveToDB then inserts when the
''' status is New or runs an UPDATE when it is Modify. Every database method goes through
''' G_objService, which SetService assigns only when that service reports a live connection.
''' Failures don't raise: methods return False and put text into ErrorMessage, and a failed load or
''' a delete wipes the fields with ClearData.
''' </summary>
Public Class SysGPS
  Inherits CalvoBex.SysBaseCargo

  '系统GPS定位,该数据主要由独立的定位服务进行刷新
  '车辆的地理位置信息，使用此信息前，请调用GPS服务

  '固有部份开始:勿修改
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  ''' <summary>
  ''' Failure paths either set a fixed message or append to what is already here, so text from an
  ''' earlier failed call can remain.
  ''' </summary>
  Private strErrorMsg As String

  Public Sub New()
    ' ClearData leaves the new object in New status with GPSID -1, so a first SaveToDB inserts.
    SetDefaultNew()
  End Sub

  '对象关联
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    '设置服务器
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function
  '对象状态
  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      ObjStatus = lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      ' Assigning the status directly does not touch the fields or GPSID; setting New on a loaded
      ' object makes the next SaveToDB insert another row.
      If lObjStatus <> Value Then
        lObjStatus = Value
      End If
    End Set
  End Property
  '出错说明
  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property
  '固有部份结束

  '对象标识
  Private lGPSID As Int32
  Public Property GPSID() As Int32
    Get
      GPSID = lGPSID
    End Get
    Set(ByVal Value As Int32)
      ' Unlike the other setters this does not call ChangeObjStatus; GPSID is also the row that
      ' LoadFromDB, CopyFromDB and Delete use when no key is passed, and the row the UPDATE
      ' targets.
      lGPSID = Value
    End Set
  End Property

  Private strCarIndex As String
  Public Property CarIndex() As String
    Get
      CarIndex = strCarIndex
    End Get
    Set(ByVal Value As String)
      ' Setters only mark a change when the value differs, so re-assigning the same value leaves
      ' an Update object Update and SaveToDB writes nothing.
      If strCarIndex <> Value Then
        strCarIndex = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Private strCarCode As String
  Public Property CarCode() As String
    Get
      CarCode = strCarCode
    End Get
    Set(ByVal Value As String)
      If strCarCode <> Value Then
        strCarCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '司机
  Private strDriver As String
  Public Property Driver() As String
    Get
      Driver = strDriver
    End Get
    Set(ByVal Value As String)
      If strDriver <> Value Then
        strDriver = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '方向
  Private cDirection As Decimal
  Public Property Direction() As Decimal
    Get
      Direction = cDirection
    End Get
    Set(ByVal Value As Decimal)
      If cDirection <> Value Then
        cDirection = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '速度
  Private cSpeed As Decimal
  Public Property Speed() As Decimal
    Get
      Speed = cSpeed
    End Get
    Set(ByVal Value As Decimal)
      If cSpeed <> Value Then
        cSpeed = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '经度
  Private dLongitude As Double
  Public Property Longitude() As Double
    Get
      Longitude = dLongitude
    End Get
    Set(ByVal Value As Double)
      If dLongitude <> Value Then

        dLongitude = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '纬度
  Private dLatitude As Double
  Public Property Latitude() As Double
    Get
      Latitude = dLatitude
    End Get
    Set(ByVal Value As Double)
      If dLatitude <> Value Then
        dLatitude = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '高度
  Private cHeight As Decimal
  Public Property Height() As Decimal
    Get
      Height = cHeight
    End Get
    Set(ByVal Value As Decimal)
      If cHeight <> Value Then
        cHeight = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '定位时间
  Private dtGPSTime As Date
  Public Property GPSTime() As Date
    Get
      GPSTime = dtGPSTime
    End Get
    Set(ByVal Value As Date)
      If dtGPSTime <> Value Then
        dtGPSTime = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '地名
  Private strLocation As String
  Public Property Location() As String
    Get
      Location = strLocation
    End Get
    Set(ByVal Value As String)
      If strLocation <> Value Then
        strLocation = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '定位类型
  Private lGPSType As Int32
  Public Property GPSType() As Int32
    Get
      GPSType = lGPSType
    End Get
    Set(ByVal Value As Int32)
      If lGPSType <> Value Then
        lGPSType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
  '<<业务属性结束.

  '>>数据操作:装载和存贮等
  Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
    On Error GoTo errHand

    ' A missing or negative key falls back to the current GPSID; if that is still negative (e.g.
    ' -1 after ClearData) the function returns False without setting a message or clearing data.
    If lKey < 0 Then lKey = lGPSID

    '?唯一行键的确定(GPSID)
    If lKey < 0 Then Exit Function
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      '装载数据,如果装载不成功,清除缓冲区数据不作更改
      If Not LoadDataFromDB(lKey) Then GoTo errHand
      lGPSID = lKey
      LoadFromDB = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo errHand
    End If
    '设置对象状态
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate
    Exit Function
errHand:
    ' Failure leaves a blank New object with GPSID -1, losing whatever was loaded before.
    ClearData()
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
  End Function

  ''' <summary>
  ''' Makes this object a copy that will be saved as a new row. If the key is the row already loaded
  ''' and unchanged, nothing is re-read: as on the reload path, GPSID is dropped and the status flips
  ''' to New.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
    If lKey < 0 Then lKey = lGPSID

    '>不同唯一行键方式一:唯一行键类型是Int32类型.
    If lKey < 0 Then
      CopyFromDB = False
    ElseIf lKey = lGPSID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate Then
      lGPSID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusNew
      CopyFromDB = True
    ElseIf LoadFromDB(lKey) Then
      lGPSID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusNew
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If
    '<不同唯一行键方式一:唯一行键类型是Int32类型.
  End Function

  Public Function SaveToDB() As Boolean
    On Error GoTo errHand

    If G_objService.DB_IsConnect Then
      Dim strSQL As String
      ' Example: a loaded row with Speed changed is Modify and gets an UPDATE keyed on GPSID; a
      ' new object gets an INSERT and takes the key returned by DB_GetInsertID.
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.objStatusNew
          strSQL = GetInsertSQL()
          lGPSID = G_objService.DB_GetInsertID(strSQL, False) '>返回唯一行键:定长变长方式采用
          ' A returned key of zero or less is treated as a failed insert; lGPSID then holds that
          ' value and the status stays New.
          If lGPSID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate
            SaveToDB = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo errHand
          End If
          Exit Function
        Case CalvoBex.SysConst.SysObjStatusConstants.objStatusModify
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo errHand
          End If
          Exit Function
        Case CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate
          ' Nothing changed since the load or last save, so this succeeds without touching the
          ' database.
          SaveToDB = True
          Exit Function
        Case Else
          ' Any other status, such as Deleted, is refused.
          strErrorMsg = "当前对象状态错误!"
          GoTo errHand
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo errHand
    End If
errHand:
    strErrorMsg = strErrorMsg & ErrorToString()
    SaveToDB = False
  End Function

  Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
    On Error GoTo errHand

    If lKey < 0 Then lKey = lGPSID   '唯一行键是否有有效值

    '>不同唯一行键方式一:唯一行键类型是Int32类型.
    If lKey < 0 Then
      Delete = False : strErrorMsg = "请输入编号!" : Exit Function
    End If
    '<不同唯一行键方式一:唯一行键类型是Int32类型.

    Delete = False
    If G_objService.DB_IsConnect Then
      ' The key is an Int32, so it is concatenated as a bare number.
      Dim strSQL As String = "Delete From SysGPS Where GPSID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusNew
        Delete = True
      Else
        strErrorMsg = "删除数据错误!"
        GoTo errHand
      End If
      Delete = True
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo errHand
    End If

    ' ClearData runs even when the deleted key is not the row held in this object, so its fields
    ' and GPSID are reset either way.
    ClearData()
    Exit Function
errHand:
    strErrorMsg = strErrorMsg & ErrorToString()
  End Function

  Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
    On Error GoTo errHand

    Dim rdsTemp As ADODB.Recordset
    ' Reads all columns for the key; the recordset is closed on both the normal and the error
    ' path.
    rdsTemp = G_objService.DB_ExecSelectSQL("Select * From SysGPS Where GPSID = " & lKey, False)

    ' No row: returns False and leaves every field as it was; LoadFromDB then clears them.
    If rdsTemp.EOF Then
      LoadDataFromDB = False
    Else
      '赋值
      LoadDataFromDB = True
      lGPSID = G_objService.SB_MyVal(rdsTemp.Fields("GPSID").Value)        'GPSID
      strCarIndex = G_objService.SB_MyTrim(rdsTemp.Fields("CarIndex").Value)        'CarIndex
      strCarCode = G_objService.SB_MyTrim(rdsTemp.Fields("CarCode").Value)        'CarCode
      strDriver = G_objService.SB_MyTrim(rdsTemp.Fields("Driver").Value)        '司机
      cDirection = G_objService.SB_MyVal(rdsTemp.Fields("Direction").Value)        '方向
      cSpeed = G_objService.SB_MyVal(rdsTemp.Fields("Speed").Value)        '速度
      dLongitude = G_objService.SB_MyVal(rdsTemp.Fields("Longitude").Value)        '经度
      dLatitude = G_objService.SB_MyVal(rdsTemp.Fields("Latitude").Value)        '纬度
      cHeight = G_objService.SB_MyVal(rdsTemp.Fields("Height").Value)        '高度
      dtGPSTime = G_objService.DB_MyDate(rdsTemp.Fields("GPSTime").Value)        '定位时间
      strLocation = G_objService.SB_MyTrim(rdsTemp.Fields("Location").Value)        '地名
      lGPSType = G_objService.SB_MyVal(rdsTemp.Fields("GPSType").Value)        '定位类型
    End If

    rdsTemp.Close()
    Exit Function
errHand:
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadDataFromDB = False
    ' The state check avoids closing a recordset that never opened or was already closed above.
    If rdsTemp IsNot Nothing AndAlso rdsTemp.State = ADODB.ObjectStateEnum.adStateOpen Then rdsTemp.Close()
  End Function

  Private Function GetUpdateSQL() As String
    Dim strSQL As String
    '最后是更新到某一唯一行的条件字符串
    strSQL = "Update SysGPS Set "
    strSQL = strSQL & "CarIndex='" & G_objService.SB_FormatSQLString(strCarIndex) & "',"
    strSQL = strSQL & "CarCode='" & G_objService.SB_FormatSQLString(strCarCode) & "',"
    strSQL = strSQL & "Driver='" & G_objService.SB_FormatSQLString(strDriver) & "',"
    ' Numbers use the invariant culture so the decimal mark is a dot, e.g. 12.5 rather than 12,5,
    ' which would add an extra comma to the SET list.
    strSQL = strSQL & "Direction=" & cDirection.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & "Speed=" & cSpeed.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & "Longitude=" & dLongitude.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & "Latitude=" & dLatitude.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & "Height=" & cHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    ' Dates are quoted as yyyy-MM-dd HH:mm:ss, so a cleared object writes '1900-01-01 00:00:00'.
    strSQL = strSQL & "GPSTime='" & Format(dtGPSTime, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "Location='" & G_objService.SB_FormatSQLString(strLocation) & "',"
    strSQL = strSQL & "GPSType=" & lGPSType & ""
    ' The WHERE uses the held GPSID, which LoadFromDB or an earlier insert must have set.
    strSQL = strSQL & " Where GPSID=" & lGPSID
    GetUpdateSQL = strSQL
  End Function

  Private Function GetInsertSQL() As String
    Dim strSQL As String
    '最后是增加一条记录操作
    strSQL = "Insert Into SysGPS ("
    strSQL = strSQL & "CarIndex,"
    strSQL = strSQL & "CarCode,"
    strSQL = strSQL & "Driver,"
    strSQL = strSQL & "Direction,"
    strSQL = strSQL & "Speed,"
    strSQL = strSQL & "Longitude,"
    strSQL = strSQL & "Latitude,"
    strSQL = strSQL & "Height,"
    strSQL = strSQL & "GPSTime,"
    strSQL = strSQL & "Location,"
    strSQL = strSQL & "GPSType"
    strSQL = strSQL & ") Values("

    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarIndex) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarCode) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDriver) & "',"
    strSQL = strSQL & cDirection.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & cSpeed.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & dLongitude.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & dLatitude.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & cHeight.ToString(System.Globalization.CultureInfo.InvariantCulture) & ","
    strSQL = strSQL & "'" & Format(dtGPSTime, "yyyy-MM-dd HH:mm:ss") & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLocation) & "',"
    strSQL = strSQL & lGPSType & ""
    strSQL = strSQL & ")"
    GetInsertSQL = strSQL
  End Function
  '<<数据库操作结束

  '>>类和对象新事件
  '清空数据
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    '不可直接赋值:Copy
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusNew

    '设置默认值
    lGPSID = -1
    ' GPSID -1, set just above, is the no-row marker that every key check in this class tests with
    ' < 0.
    strCarIndex = ""  'CarIndex
    strCarCode = ""  'CarCode
    strDriver = ""  '司机
    cDirection = 0  '方向
    cSpeed = 0  '速度
    dLongitude = 0  '经度
    dLatitude = 0  '纬度
    cHeight = 0  '高度
    ' Cleared objects carry 1900-01-01 as GPSTime, and a save without setting it writes that date.
    dtGPSTime = CDate("1900-01-01")  '定位时间
    strLocation = ""  '地名
    lGPSType = 0  '定位类型
  End Sub
  Private Sub SetDefaultNew()
    '为确保安全,调用清空数据,同时非常重要
    ClearData()

  End Sub
  ''' <summary>
  ''' Called by every business setter after a real change; only Update moves, to Modify, so New
  ''' stays an insert and Deleted stays Deleted.
  ''' </summary>
  Private Sub ChangeObjStatus()
    '改变对象状态
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.objStatusNew
        'Do Nothing
      Case CalvoBex.SysConst.SysObjStatusConstants.objStatusModify
        'Do Nothing
      Case CalvoBex.SysConst.SysObjStatusConstants.objStatusUpdate
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objStatusModify
      Case CalvoBex.SysConst.SysObjStatusConstants.objStatusDeleted
        'Do Nothing
    End Select
  End Sub
End Class
