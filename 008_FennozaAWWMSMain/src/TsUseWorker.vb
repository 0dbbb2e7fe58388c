' Maps one row of the TsUseWorker table onto an object whose fields mirror its columns, and tracks
' whether the object is new, unchanged or edited so that a single save call can pick insert or
' update. A connected server object is handed in through SetService, and the load, save and delete
' methods all work through G_objService after checking its connection. Loading fills the fields
' and marks the object NORMAL, a setter that changes a value moves NORMAL to MODIFIED through
' ChangeObjStatus, and SaveToDB then inserts for NEW, updates for MODIFIED and writes nothing for
' NORMAL. The load, save and delete methods report failure by returning False and leaving text in
' ErrorMessage instead of throwing.
Imports System.Web
Imports System.Math
Imports System.Drawing.Color
Imports System.Type
 Imports AWTruckMain
Public Class TsUseWorker
  Inherits CalvoBex.SysBaseCargo

  ''' <summary>
  ''' Life-cycle state. It is NEW until a row is loaded or inserted, NORMAL right after a load or
  ''' save, and MODIFIED after a setter changes a loaded value. SaveToDB chooses its action from it.
  ''' </summary>
  Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  ''' <summary>
  ''' Fixed messages replace this text. The error handlers append the runtime error description to
  ''' whatever is already there, and ClearData leaves it untouched.
  ''' </summary>
  Dim strErrorMsg As String

  ''' <summary>
  ''' Key of the row. It is -1 when the object has no row, which is its value after ClearData,
  ''' CopyFromDB and a successful Delete.
  ''' </summary>
  Dim lUseWorkerID As Int32
  Dim strWorkerGroupNo As String
  Dim lTsWorkType As Int32
  Dim cTsPrice As Decimal
  Dim strWorkPersonNo As String
  Dim strTsWorkNote As String
  Dim cUnitPrice As Decimal
  Dim cWorkAmount As Decimal
  Dim cBasePrice As Decimal
  Dim strProjectNo As String
  Dim strObjectNo As String
  Dim strRouteNo As String
  ''' <summary>
  ''' JobType, Unit and RoleType reset to -1 in ClearData, while the other numeric fields reset to
  ''' 0.
  ''' </summary>
  Dim lJobType As Int32
  Dim lUnit As Int32
  Dim lRoleType As Int32
  Dim cWorkHour As Decimal
#Region " Class Object Initialize "

  ''' <summary>
  ''' Starts as an empty NEW object with ID -1, so a first SaveToDB inserts.
  ''' </summary>
  Public Sub New()
    SetDefaultNew()
  End Sub

  ''' <summary>
  ''' Keeps the server only when it is already connected. On False, any previously stored service
  ''' stays in place.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect() Then
      G_objService = objSvc
      Return True
    Else
      Return False
    End If
  End Function
#End Region

#Region " Class Object Properties "

  Public Property [ObjStatus]() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      [ObjStatus] = lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      ' Unlike the data setters, this writes the state straight through, so a caller can force a
      ' state, for example mark a loaded object MODIFIED to make SaveToDB rewrite it.
      If lObjStatus <> Value Then
        lObjStatus = Value
      End If
    End Set
  End Property

  Public ReadOnly Property [ErrorMessage]() As String
    Get
      [ErrorMessage] = strErrorMsg
    End Get
  End Property
#End Region

#Region " Class Method Property "
'**************************************************
'*Summary: UseWorkerID
'**************************************************
Public Property UseWorkerID() As Int32
    Get
        UseWorkerID = lUseWorkerID
    End Get
    Set(byVal Value As Int32)
      ' Assigning the ID leaves the status alone. Pointing the object at another key and calling
      ' LoadFromDB with no argument therefore loads that row.
      lUseWorkerID = Value
    End Set
  End Property
'**************************************************
'*Summary: WorkerGroupNo
'**************************************************
Public Property WorkerGroupNo() As String
    Get
        WorkerGroupNo = strWorkerGroupNo
    End Get
    Set(byVal Value As String)
      ' This setter and the ones below mark the object edited only when the value really changes.
      ' Assigning the same value leaves a NORMAL object NORMAL, so SaveToDB writes nothing.
      If strWorkerGroupNo <> Value Then
        strWorkerGroupNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: TsWorkType
'**************************************************
Public Property TsWorkType() As Int32
    Get
        TsWorkType = lTsWorkType
    End Get
    Set(byVal Value As Int32)
      If lTsWorkType <> Value Then
        lTsWorkType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: TsPrice
'**************************************************
Public Property TsPrice() As Decimal
    Get
        TsPrice = cTsPrice
    End Get
    Set(byVal Value As Decimal)
      If cTsPrice <> Value Then
        cTsPrice = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: WorkPersonNo
'**************************************************
Public Property WorkPersonNo() As String
    Get
        WorkPersonNo = strWorkPersonNo
    End Get
    Set(byVal Value As String)
      If strWorkPersonNo <> Value Then
        strWorkPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: TsWorkNote
'**************************************************
Public Property TsWorkNote() As String
    Get
        TsWorkNote = strTsWorkNote
    End Get
    Set(byVal Value As String)
      If strTsWorkNote <> Value Then
        strTsWorkNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: UnitPrice
'**************************************************
Public Property UnitPrice() As Decimal
    Get
        UnitPrice = cUnitPrice
    End Get
    Set(byVal Value As Decimal)
      If cUnitPrice <> Value Then
        cUnitPrice = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: WorkAmount
'**************************************************
Public Property WorkAmount() As Decimal
    Get
        WorkAmount = cWorkAmount
    End Get
    Set(byVal Value As Decimal)
      If cWorkAmount <> Value Then
        cWorkAmount = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: BasePrice
'**************************************************
Public Property BasePrice() As Decimal
    Get
        BasePrice = cBasePrice
    End Get
    Set(byVal Value As Decimal)
      If cBasePrice <> Value Then
        cBasePrice = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: ProjectNo
'**************************************************
Public Property ProjectNo() As String
    Get
        ProjectNo = strProjectNo
    End Get
    Set(byVal Value As String)
      If strProjectNo <> Value Then
        strProjectNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: ObjectNo
'**************************************************
Public Property ObjectNo() As String
    Get
        ObjectNo = strObjectNo
    End Get
    Set(byVal Value As String)
      If strObjectNo <> Value Then
        strObjectNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: RouteNo
'**************************************************
Public Property RouteNo() As String
    Get
        RouteNo = strRouteNo
    End Get
    Set(byVal Value As String)
      If strRouteNo <> Value Then
        strRouteNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: JobType
'**************************************************
Public Property JobType() As Int32
    Get
        JobType = lJobType
    End Get
    Set(byVal Value As Int32)
      If lJobType <> Value Then
        lJobType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: Unit
'**************************************************
Public Property Unit() As Int32
    Get
        Unit = lUnit
    End Get
    Set(byVal Value As Int32)
      If lUnit <> Value Then
        lUnit = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: RoleType
'**************************************************
Public Property RoleType() As Int32
    Get
        RoleType = lRoleType
    End Get
    Set(byVal Value As Int32)
      If lRoleType <> Value Then
        lRoleType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
'**************************************************
'*Summary: WorkHour
'**************************************************
Public Property WorkHour() As Decimal
    Get
        WorkHour = cWorkHour
    End Get
    Set(byVal Value As Decimal)
      If cWorkHour <> Value Then
        cWorkHour = Value
        ChangeObjStatus()
      End If
    End Set
  End Property
#End Region

#Region " Class Object Database Operation "

  ''' <summary>
  ''' Loads a row into this object and discards any unsaved edits. A missing row or no connection
  ''' returns False and leaves the fields as they were. On success the key becomes the ID and the
  ''' object is NORMAL.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
    On Error GoTo L1
    Dim bRet As Boolean
    ' The default key of -1 falls back to the current ID. On an unsaved object that ID is also -1,
    ' so the call returns False.
    If lKey < 0 Then lKey = lUseWorkerID
    If lKey < 0 Then Return False

    bRet = False
    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(lKey) Then
        lUseWorkerID = lKey
        bRet = True
      Else
        Exit Function
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      Exit Function
    End If

    ' Reached only after a successful load, so the freshly read values count as unedited.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL

    Return bRet

L1:
    ' A runtime error wipes the object back to an empty NEW record before reporting.
    ClearData()
    strErrorMsg = strErrorMsg + ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Turns the object into an unsaved duplicate of a row: the fields keep the row's values, but the
  ''' ID becomes -1 and the status NEW, so the next SaveToDB inserts a new row. Example:
  ''' CopyFromDB(12) reads row 12, sets the ID to -1, and SaveToDB then stores whatever ID the
  ''' database returns.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
    If lKey < 0 Then lKey = lUseWorkerID
    If lKey < 0 Then
      Return False
    End If

    ' The same key is already loaded and unedited, so the fields in memory are reused without
    ' reading the database. The status flips to NEW and the ID becomes -1.
    If lKey = lUseWorkerID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL Then
      lUseWorkerID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
      Return True
    End If

    ' Otherwise the row is read fresh, which also discards any unsaved edits of the current
    ' record.
    If LoadFromDB(lKey) Then
      lUseWorkerID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Writes the object according to its status and returns True when the write succeeded or none
  ''' was needed. Example: a new object with WorkerGroupNo set stays NEW, so it is inserted, and if
  ''' the database returns 57 the ID becomes 57 and the status NORMAL. Setting TsPrice to 12.5 then
  ''' makes it MODIFIED, and the next call runs the UPDATE ending in Where UseWorkerID=57.
  ''' </summary>
  Public Function SaveToDB() As Boolean
    On Error GoTo L1
    Dim strSQL As String
    Dim bRet As Boolean

    If G_objService.DB_IsConnect Then
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
          strSQL = GetInsertSQL()
          ' The ID the database gives the new row becomes the record's ID. A value of zero or
          ' less counts as a failed insert.
          lUseWorkerID = G_objService.DB_GetInsertID(strSQL, False)
          If lUseWorkerID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL
            bRet = True
          Else
            ' After a failed insert the ID keeps the returned value, and the status stays NEW.
            strErrorMsg = "新增数据错误!"
            Exit Function
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_MODIFIED
          strSQL = GetUpdateSQL()
          ' On a failed update the status stays MODIFIED, so a later call tries the update again.
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL
            bRet = True
          Else
            strErrorMsg = "更新数据错误!"
            Exit Function
          End If

        ' An unedited object needs no write and still counts as saved.
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL
          bRet = True

        ' Any other state, such as NULL, refuses to save.
        Case Else
          strErrorMsg = "当前对象状态错误!"
          Exit Function
      End Select
    Else
      strErrorMsg = "没有数据库联结!"
      Exit Function
    End If

    Return bRet

L1:
    strErrorMsg = strErrorMsg + ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Deletes the row with the given key, or with the current ID when none is given. After a
  ''' successful delete the object is cleared to an empty NEW record, even when the key named a
  ''' different row than the one loaded.
  ''' </summary>
  Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
    On Error GoTo L1
    Dim strSQL As String
    Dim bRet As Boolean

    If lKey < 0 Then lKey = lUseWorkerID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    bRet = False

    If G_objService.DB_IsConnect Then '连接数据库

      ' The key is an Int32 joined into the text, so the condition is always a single integer
      ' comparison.
      strSQL = "Delete From TsUseWorker Where UseWorkerID= " & lKey
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
        bRet = True
      Else
        strErrorMsg = "删除数据错误!"
        Exit Function
      End If

      bRet = True
    Else
      strErrorMsg = "没有数据库联结!"
      Exit Function
    End If

    ClearData()
    Return bRet

L1:
    strErrorMsg = strErrorMsg + ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Reads the row for the key and copies each column into its field. Text columns pass through
  ''' SB_MyTrim, and numeric ones pass through SB_MyVal before the CInt or CDec conversion. An empty
  ''' result returns False and leaves every field as it was.
  ''' </summary>
  Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
    On Error GoTo L0
  Dim rsTmp As ADODB.Recordset
  Dim bRet As Boolean
  rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsUseWorker Where UseWorkerID = " & lKey, False)

  If rsTmp.EOF Then
    bRet = False
    rsTmp.Close()
    Exit Function
  Else
    bRet = True

          strWorkerGroupNo = G_objService.SB_MyTrim(rsTmp.Fields("WorkerGroupNo").Value)
          lTsWorkType = CInt(G_objService.SB_MyVal(rsTmp.Fields("TsWorkType").Value))
          cTsPrice = CDec(G_objService.SB_MyVal(rsTmp.Fields("TsPrice").Value))
          strWorkPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("WorkPersonNo").Value)
          strTsWorkNote = G_objService.SB_MyTrim(rsTmp.Fields("TsWorkNote").Value)
          cUnitPrice = CDec(G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value))
          cWorkAmount = CDec(G_objService.SB_MyVal(rsTmp.Fields("WorkAmount").Value))
          cBasePrice = CDec(G_objService.SB_MyVal(rsTmp.Fields("BasePrice").Value))
          strProjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ProjectNo").Value)
          strObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
          strRouteNo = G_objService.SB_MyTrim(rsTmp.Fields("RouteNo").Value)
          lJobType = CInt(G_objService.SB_MyVal(rsTmp.Fields("JobType").Value))
          lUnit = CInt(G_objService.SB_MyVal(rsTmp.Fields("Unit").Value))
          lRoleType = CInt(G_objService.SB_MyVal(rsTmp.Fields("RoleType").Value))
          cWorkHour = CDec(G_objService.SB_MyVal(rsTmp.Fields("WorkHour").Value))
  End If
  rsTmp.Close()

    Return bRet

L0:
    ' bRet becomes True only once the row is found. A failure part-way through copying columns
    ' therefore clears the half-filled fields, while a failure before that leaves them alone.
    If bRet Then ClearData()
    strErrorMsg = strErrorMsg + ErrorToString()
    ' The recordset may never have been assigned or may already be closed, so it is closed only
    ' while still open.
    If Not rsTmp Is Nothing AndAlso rsTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTmp.Close()
    Return False
  End Function

  ''' <summary>
  ''' Builds one UPDATE that rewrites every column from the fields, changed or not, for the row with
  ''' the current ID. Text values are quoted and passed through SB_FormatSQLString, and numbers are
  ''' appended as their string form. Example: ID 57 with TsWorkType 3 yields text containing
  ''' TsWorkType=3 and ending in Where UseWorkerID=57.
  ''' </summary>
  Friend Function GetUpdateSQL() As String
    Dim strSQL As String = "Update TsUseWorker Set "

    strSQL &= "WorkerGroupNo='" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
    strSQL &= "TsWorkType=" & lTsWorkType & ","
    strSQL &= "TsPrice=" & cTsPrice & ","
    strSQL &= "WorkPersonNo='" & G_objService.SB_FormatSQLString(strWorkPersonNo) & "',"
    strSQL &= "TsWorkNote='" & G_objService.SB_FormatSQLString(strTsWorkNote) & "',"
    strSQL &= "UnitPrice=" & cUnitPrice & ","
    strSQL &= "WorkAmount=" & cWorkAmount & ","
    strSQL &= "BasePrice=" & cBasePrice & ","
    strSQL &= "ProjectNo='" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
    strSQL &= "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
    strSQL &= "RouteNo='" & G_objService.SB_FormatSQLString(strRouteNo) & "',"
    strSQL &= "JobType=" & lJobType & ","
    strSQL &= "Unit=" & lUnit & ","
    strSQL &= "RoleType=" & lRoleType & ","
    strSQL &= "WorkHour=" & cWorkHour & ""
    strSQL &= " Where UseWorkerID=" & lUseWorkerID

    Return strSQL
  End Function

  ''' <summary>
  ''' Builds the INSERT text from the current fields and quotes and formats text the same way as
  ''' GetUpdateSQL. SaveToDB runs it through DB_GetInsertID.
  ''' </summary>
  Friend Function GetInsertSQL() As String

    'Insert与Values部分的字段数量要一致!
    Dim strSQL As String = "Insert Into TsUseWorker ("
    strSQL &= "WorkerGroupNo,"
    strSQL &= "TsWorkType,"
    strSQL &= "TsPrice,"
    strSQL &= "WorkPersonNo,"
    strSQL &= "TsWorkNote,"
    strSQL &= "UnitPrice,"
    strSQL &= "WorkAmount,"
    strSQL &= "BasePrice,"
    strSQL &= "ProjectNo,"
    strSQL &= "ObjectNo,"
    strSQL &= "RouteNo,"
    strSQL &= "JobType,"
    strSQL &= "Unit,"
    strSQL &= "RoleType,"
    strSQL &= "WorkHour"
    strSQL &= ") Values("
    ' The values must follow the same order as the column list above, pair by pair. UseWorkerID is
    ' not sent: the database gives the new row its key, which SaveToDB reads back.
    strSQL &= "'" & G_objService.SB_FormatSQLString(strWorkerGroupNo) & "',"
    strSQL &= lTsWorkType & ","
    strSQL &= cTsPrice & ","
    strSQL &= "'" & G_objService.SB_FormatSQLString(strWorkPersonNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strTsWorkNote) & "',"
    strSQL &= cUnitPrice & ","
    strSQL &= cWorkAmount & ","
    strSQL &= cBasePrice & ","
    strSQL &= "'" & G_objService.SB_FormatSQLString(strProjectNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
    strSQL &= "'" & G_objService.SB_FormatSQLString(strRouteNo) & "',"
    strSQL &= lJobType & ","
    strSQL &= lUnit & ","
    strSQL &= lRoleType & ","
    strSQL &= cWorkHour & ""
    strSQL &= ")"

    Return strSQL
  End Function

#End Region

#Region " Class Object Preserve Method "

  ''' <summary>
  ''' Resets every field to its empty value and the status to NEW with ID -1, so a SaveToDB right
  ''' after this inserts a new row.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
    lUseWorkerID = -1
    strWorkerGroupNo = ""
    lTsWorkType = 0
    cTsPrice = 0
    strWorkPersonNo = ""
    strTsWorkNote = ""
    cUnitPrice = 0
    cWorkAmount = 0
    cBasePrice = 0
    strProjectNo = ""
    strObjectNo = ""
    strRouteNo = ""
    lJobType = -1
    lUnit = -1
    lRoleType = -1
    cWorkHour = 0
  End Sub

  Private Sub SetDefaultNew()
    ClearData()
  End Sub

  ''' <summary>
  ''' Moves only NORMAL to MODIFIED. A NEW object stays NEW, so edits before the first save still
  ''' end in an insert, and MODIFIED and NULL are left as they are.
  ''' </summary>
  Private Sub ChangeObjStatus()
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NEW
        Exit Sub
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_MODIFIED
        Exit Sub
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NORMAL
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_MODIFIED
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_STATE_NULL
        Exit Sub
    End Select

  End Sub

#End Region

End Class
