' Keeps one PriceAirVoy row in memory, a voyage code linked to a price by PriceID, and moves it to
' and from the database through G_objService. SetService must set that service before any database
' call. ObjStatus decides what SaveToDB does: OBJ_INIT inserts and takes the new key, OBJ_UPDATED
' rewrites the row, and OBJ_LOADED writes nothing. The PriceID and VoyageCode setters move a
' loaded object to OBJ_UPDATED through ChangeObjStatus. After each successful insert, update or
' delete, UpdateToPriceMain rebuilds the AllVoys text of the affected PriceMain from all voyage
' rows that share its PriceID.
Option Strict Off
Option Explicit On
Public Class PriceAirVoy
  Inherits CalvoBex.SysBaseCargo

  ''' <summary>
  ''' Lifecycle flag read by SaveToDB; LoadFromDB and a successful save set OBJ_LOADED, while
  ''' ClearData, CopyFromDB and Delete set OBJ_INIT.
  ''' </summary>
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  Private strErrorMsg  As String

  ''' <summary>
  ''' Row key; -1 means not stored yet, and every method called without a key falls back to it.
  ''' </summary>
  Private lPriAirVoyID  As Integer
  Private lPriceID  As Integer
  Private strVoyageCode  As String

  Public Sub New()
    SetDefaultNew()
  End Sub

  ''' <summary>
  ''' Keeps the service only when its connection is open; on False whatever G_objService held before
  ''' stays in place.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function

  '-- 状态
  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      ObjStatus = CType(lObjStatus, CalvoBex.SysConst.SysObjStatusConstants)
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      If lObjStatus <> Value Then
        lObjStatus = Value
      End If
    End Set
  End Property

  '-- 错误信息
  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property

  '-- 航空价格ID
  Public Property PriAirVoyID() As Integer
    Get
      PriAirVoyID = lPriAirVoyID
    End Get
    Set(ByVal Value As Integer)
      ' Unlike the other setters this does not call ChangeObjStatus, so pointing the object at
      ' another key leaves the status unchanged; call LoadFromDB() afterwards to read that row.
      lPriAirVoyID = Value
    End Set
  End Property

  Public Property PriceID() As Integer
    Get
      PriceID = lPriceID
    End Get
    Set(ByVal Value As Integer)
      ' Comparing first means reassigning the same value keeps a loaded object in OBJ_LOADED, so
      ' SaveToDB skips the write.
      If lPriceID <> Value Then
        lPriceID = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 航次
  Public Property VoyageCode() As String
    Get
      VoyageCode = strVoyageCode
    End Get
    Set(ByVal Value As String)
      If strVoyageCode <> Value Then
        strVoyageCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '***** Function ***************************************************
  '*** Load from database
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1

    ' With no argument the current key is used; a negative key returns False without touching the
    ' fields or the error text.
    If lKey < 0 Then lKey = lPriAirVoyID
    If lKey < 0 Then Exit Function

    LoadFromDB = False

    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(lKey) Then
        lPriAirVoyID = lKey
        LoadFromDB = True
      Else
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' Reached only after the fields were filled, so the freshly read values count as unchanged.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
    Exit Function
L1:
    ' Any failure, including a missing row, ends here, and ClearData wipes every field and the
    ' key, so a failed load leaves no stale data.
    ClearData()
    ' Err.Description is appended to whatever strErrorMsg already holds, since no method here
    ' clears it first.
    strErrorMsg = strErrorMsg & Err.Description
    LoadFromDB = False
  End Function

  '***** Function ***************************************************
  '*** Copy from database
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

    ' Turns the object into an unsaved duplicate. If the same key is already loaded there is no
    ' reread; otherwise LoadFromDB fills the fields. Either way the key becomes -1 and the status
    ' OBJ_INIT, so the next SaveToDB inserts a new row with the same PriceID and VoyageCode.
    If lKey < 0 Then lKey = lPriAirVoyID
    If lKey < 0 Then
      CopyFromDB = False
    ElseIf lKey = lPriAirVoyID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED Then
      lPriAirVoyID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
      CopyFromDB = True
    ElseIf LoadFromDB(lKey) Then
      lPriAirVoyID = -1
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If
  End Function

  '***** Function ***************************************************
  '*** Save to database
  Public Function SaveToDB() As Boolean
    On Error GoTo L1
    Dim strSQL As String

    If G_objService.DB_IsConnect Then
      Select Case lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
          strSQL = GetInsertSQL()
          ' DB_GetInsertID returns the new key; zero or less is treated as a failed insert.
          lPriAirVoyID = G_objService.DB_GetInsertID(strSQL, False)
          If lPriAirVoyID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
            ' If the PriceMain save throws, L1 catches it and SaveToDB returns False, although the
            ' voyage row is already written and the object is OBJ_LOADED.
            UpdateToPriceMain(lPriceID)
            SaveToDB = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If

        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
          ' Starts as the in-memory PriceID, so only one PriceMain is refreshed when the stored
          ' row cannot be read back.
          Dim lOldPriceID As Integer = lPriceID
          Dim cmdSel As New ADODB.Command
          cmdSel.ActiveConnection = G_objService.DBConnection
          ' Reads the PriceID stored before this update, because the PriceID setter may have moved
          ' the voyage to another price.
          cmdSel.CommandText = "Select PriceID From PriceAirVoy Where PriAirVoyID=?"
          cmdSel.Parameters.Append(cmdSel.CreateParameter("@PriAirVoyID", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, lPriAirVoyID))
          Dim objOld As ADODB.Recordset = cmdSel.Execute()
          If Not objOld.EOF Then lOldPriceID = G_objService.SB_MyVal(objOld.Fields("PriceID").Value)
          objOld.Close()
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
            UpdateToPriceMain(lPriceID)
            ' When the voyage moved, the old price is rebuilt too: a PriceID changed from 5 to 8
            ' rebuilds AllVoys of 8, then of 5, which drops this voyage from the list of 5.
            If lOldPriceID <> lPriceID Then UpdateToPriceMain(lOldPriceID)
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        ' Nothing changed since the load or the last save, so no SQL runs.
        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
          SaveToDB = True
        ' Any other status, such as OBJ_DELETED, is refused.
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
    strErrorMsg = strErrorMsg & Err.Description
    SaveToDB = False
  End Function

  '***** Function ***************************************************
  '*** Delete from database
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    Dim strSQL As String

    If lKey < 0 Then lKey = lPriAirVoyID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    Delete = False

    If G_objService.DB_IsConnect Then
      ' Loading first checks that the row exists and fills lPriceID, which UpdateToPriceMain still
      ' needs after the row is gone; on failure Delete returns False with the fields already
      ' cleared.
      If LoadFromDB(lKey) Then
        strSQL = "Delete From PriceAirVoy Where PriAirVoyID= " & lKey
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
          ' Runs after the delete, so the rebuilt AllVoys no longer contains this voyage.
          UpdateToPriceMain(lPriceID)
          lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
          Delete = True
        Else
          strErrorMsg = "删除数据错误!"
          GoTo L1
        End If
        Delete = True
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' After a successful delete the object is left empty with key -1.
    ClearData()
    Exit Function
L1:
    strErrorMsg = strErrorMsg & Err.Description
    Delete = False
  End Function

  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    On Error GoTo L0

    Dim objRec As ADODB.Recordset
    Dim strSQL As String

    strSQL = "Select * From PriceAirVoy Where PriAirVoyID = " & lKey
    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

    ' No matching row returns False with no error text; LoadFromDB then clears the object.
    If objRec.EOF Then
      LoadDataFromDB = False
      objRec.Close()
      Exit Function
    End If

    LoadDataFromDB = True
    ' PriAirVoyID is not read here; LoadFromDB sets it from the key once this returns True.
    lPriceID = G_objService.SB_MyVal(objRec.Fields("PriceID").Value)
    strVoyageCode = G_objService.SB_MyTrim(objRec.Fields("VoyageCode").Value)
    objRec.Close()

    Exit Function
L0:
    strErrorMsg = strErrorMsg & Err.Description
    LoadDataFromDB = False
  End Function

  '***** Function ***************************************************
  '*** Make UpdateSQL
  Private Function GetUpdateSQL() As String

    Dim strSQL As String

    strSQL = "Update PriceAirVoy Set "

    ' Every column is written, not only the changed ones, and the Where clause uses the in-memory
    ' key.
    strSQL = strSQL & "PriceID=" & lPriceID & ","
    strSQL = strSQL & "VoyageCode='" & G_objService.SB_FormatSQLString(strVoyageCode) & "'"

    strSQL = strSQL & " Where PriAirVoyID=" & lPriAirVoyID

    GetUpdateSQL = strSQL
  End Function

  '***** Function ***************************************************
  '*** Make InsertSQL
  Private Function GetInsertSQL() As String

    Dim strSQL As String

    strSQL = "Insert Into PriceAirVoy (" _
         & "PriceID," _
         & "VoyageCode" _
        & ") Values("

    ' The key column is not listed; SaveToDB takes the new key from DB_GetInsertID.
    strSQL = strSQL & lPriceID & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyageCode) & "'"

    strSQL = strSQL & ")"

    GetInsertSQL = strSQL
  End Function

  '***** Function ***************************************************
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

    ' Clearing also returns the status to OBJ_INIT, so a following SaveToDB would insert; -1 marks
    ' both ids as unset.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
    lPriAirVoyID = -1
    lPriceID = -1
    strVoyageCode = ""
  End Sub

  '***** Function ***************************************************
  Private Sub SetDefaultNew()
    ClearData()
  End Sub

  '***** Function ***************************************************
  Private Sub ChangeObjStatus()
    ' Only OBJ_LOADED becomes OBJ_UPDATED. An OBJ_INIT object must still be inserted, so edits
    ' before its first save keep it OBJ_INIT; OBJ_UPDATED and OBJ_DELETED stay as they are.
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETED
    End Select
  End Sub

  '***** Function ***************************************************
  Private Sub UpdateToPriceMain(ByVal lPriMainID As Integer)

    'Update AllVoys to PriceMain
    Dim objMain As PriceMain
    Dim objRec As ADODB.Recordset
    Dim strSQL, strVoys As String

    ' A fresh PriceMain on the same service holds the parent price; with a key of zero or less, or
    ' a parent that fails to load, nothing changes.
    objMain = New PriceMain
    strVoys = ""
    objMain.SetService(G_objService)

    If lPriMainID > 0 Then
      If objMain.LoadFromDB(lPriMainID) Then
        ' Lists every voyage of the price: it includes this one after an insert or update, and
        ' leaves it out after a delete.
        strSQL = "Select VoyageCode From PriceAirVoy Where PriceID=" & lPriMainID
        objRec = G_objService.DB_ExecSelectSQL(strSQL, False)
        While Not objRec.EOF
          ' Each trimmed code is followed by one space, so codes V1 and V2 give "V1 V2 ", and a
          ' price with no voyages gets an empty string.
          strVoys = strVoys & G_objService.SB_MyTrim(objRec.Fields("VoyageCode").Value) & " "
          objRec.MoveNext()
        End While
        objRec.Close()

        objMain.AllVoys = strVoys
        ' A failed parent save becomes an exception, so the calling method's On Error handler
        ' reports it.
        If Not objMain.SaveToDB() Then Throw New Exception("更新航次列表错误!")
      End If
    End If

  End Sub

End Class
