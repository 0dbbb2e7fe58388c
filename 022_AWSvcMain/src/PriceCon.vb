' Keeps one PriceCon row in memory, a price condition with its container type, fee group code,
' note, per-currency totals and extra-fee fields, and moves it to and from the database through
' G_objService. SetService must set that service first. SaveToDB follows ObjStatus: OBJ_INIT
' inserts and then MakingTsFeeGroupCode gives the new row a fee group code and tags the TsInputFee
' row named by FrtFeeID with it, OBJ_UPDATED rewrites all columns, and OBJ_LOADED writes nothing.
' SetSubFeeTotal recomputes the three totals from the TsInputFee lines of that fee group and saves
' them, and Delete removes the condition together with those lines.
Option Strict Off
Option Explicit On
Public Class PriceCon
  Inherits CalvoBex.SysBaseCargo

  ''' <summary>
  ''' Lifecycle flag read by SaveToDB; LoadFromDB and a successful save set OBJ_LOADED, while
  ''' ClearData, CopyFromDB and Delete set OBJ_INIT.
  ''' </summary>
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  Private strErrorMsg As String

  ''' <summary>
  ''' Row key, -1 until inserted; callers can only read it, and it is set by LoadFromDB, an insert
  ''' or ClearData.
  ''' </summary>
  Private lPriConID As Integer
  Private lPriceID As Integer
  Private lFrtFeeID As Integer
  Private strContainerTypeNo As String
  ''' <summary>
  ''' Fee group code that ties TsInputFee lines to this condition; when it is empty no lines are
  ''' summed or deleted with the condition.
  ''' </summary>
  Private strTsFeeGroupCode As String
  Private strPriConNote As String
  ''' <summary>
  ''' Per-currency sums; SetSubFeeTotal overwrites them from the fee lines, and callers can also set
  ''' them directly.
  ''' </summary>
  Private cTotalUSD As Decimal
  Private cTotalRMB As Decimal
  Private cTotalHKD As Decimal
  Private strPriFeeTypeNo As String
  Private strPriFeeName As String
  Private strPriFeeNote As String
  Private strPriFeeRate As String

  ''' <summary>
  ''' Resets every field to its unset value; New calls it.
  ''' </summary>
  Private Sub Class_Initialize_Renamed()
    '***** Function ***************************************************
    '*** Class_Initialize
    SetDefaultNew()
  End Sub

  Public Sub New()
    Class_Initialize_Renamed()
  End Sub

  ''' <summary>
  ''' Keeps the service only when its connection is open; on False whatever G_objService held before
  ''' stays in place.
  ''' </summary>
  Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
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
      ' Assigning OBJ_INIT clears every field, including PriConID.
      If lObjStatus <> Value Then
        ChangeObjStatus()
        lObjStatus = Value
        If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT Then SetDefaultNew()
      End If
    End Set
  End Property

  '-- 错误信息
  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property

  '-- 价格条件ID
  Public ReadOnly Property PriConID() As Integer
    Get
      PriConID = lPriConID
    End Get
  End Property

  '-- 价格主ID
  Public Property PriceID() As Integer
    Get
      PriceID = lPriceID
    End Get
    Set(ByVal Value As Integer)
      ' Same pattern in every setter: only a real change moves a loaded object to OBJ_UPDATED, and
      ' reassigning an equal value leaves it OBJ_LOADED.
      If lPriceID <> Value Then
        lPriceID = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 货运费用ID
  Public Property FrtFeeID() As Integer
    Get
      FrtFeeID = lFrtFeeID
    End Get
    Set(ByVal Value As Integer)
      If lFrtFeeID <> Value Then
        lFrtFeeID = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 箱型类型
  Public Property ContainerTypeNo() As String
    Get
      ContainerTypeNo = strContainerTypeNo
    End Get
    Set(ByVal Value As String)
      If strContainerTypeNo <> Value Then
        strContainerTypeNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 费用Group编号
  Public Property TsFeeGroupCode() As String
    Get
      TsFeeGroupCode = strTsFeeGroupCode
    End Get
    Set(ByVal Value As String)
      If strTsFeeGroupCode <> Value Then
        strTsFeeGroupCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 价格条件备注
  Public Property PriConNote() As String
    Get
      PriConNote = strPriConNote
    End Get
    Set(ByVal Value As String)
      If strPriConNote <> Value Then
        strPriConNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- Total USD
  Public Property TotalUSD() As Decimal
    Get
      TotalUSD = cTotalUSD
    End Get
    Set(ByVal Value As Decimal)
      ' Decimal comparison, so setting 10.00 over 10 counts as equal and does not mark the object
      ' changed.
      If cTotalUSD <> Value Then
        cTotalUSD = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- Total RMB
  Public Property TotalRMB() As Decimal
    Get
      TotalRMB = cTotalRMB
    End Get
    Set(ByVal Value As Decimal)
      If cTotalRMB <> Value Then
        cTotalRMB = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- Total HKD
  Public Property TotalHKD() As Decimal
    Get
      TotalHKD = cTotalHKD
    End Get
    Set(ByVal Value As Decimal)
      If cTotalHKD <> Value Then
        cTotalHKD = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 价格附加费用种类编号
  Public Property PriFeeTypeNo() As String
    Get
      PriFeeTypeNo = strPriFeeTypeNo
    End Get
    Set(ByVal Value As String)
      If strPriFeeTypeNo <> Value Then
        strPriFeeTypeNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 价格条件附加费用名称
  Public Property PriFeeName() As String
    Get
      PriFeeName = strPriFeeName
    End Get
    Set(ByVal Value As String)
      If strPriFeeName <> Value Then
        strPriFeeName = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 价格条件附加费用备注
  Public Property PriFeeNote() As String
    Get
      PriFeeNote = strPriFeeNote
    End Get
    Set(ByVal Value As String)
      If strPriFeeNote <> Value Then
        strPriFeeNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '-- 价格条件附加费率
  Public Property PriFeeRate() As String
    Get
      PriFeeRate = strPriFeeRate
    End Get
    Set(ByVal Value As String)
      If strPriFeeRate <> Value Then
        strPriFeeRate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  '***** Function ***************************************************
  '*** Load from database
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1

    ' With no argument the current PriConID is used; a negative key returns False without touching
    ' the fields or the error text.
    If lKey < 0 Then lKey = lPriConID
    If lKey < 0 Then Exit Function

    LoadFromDB = False

    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(lKey) Then
        lPriConID = lKey
        LoadFromDB = True
      Else
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    ' Set only after the fields are filled, so the freshly read values count as unchanged.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
    Exit Function
L1:
    ' Any failure, including a missing row, clears all fields and sets PriConID to -1;
    ' Err.Description is appended to the text already in strErrorMsg.
    ClearData()
    strErrorMsg = strErrorMsg & Err.Description
    LoadFromDB = False
  End Function

  '***** Function ***************************************************
  '*** Copy from database
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    ' Unlike PriceAirVoy, PriConID is kept here, and the next insert overwrites it. TsFeeGroupCode
    ' and FrtFeeID are cleared, so MakingTsFeeGroupCode makes the copy its own fee group code.
    If lKey < 0 Then lKey = lPriConID
    If lKey < 0 Then
      CopyFromDB = False
    ElseIf (lKey = lPriConID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED) OrElse LoadFromDB(lKey) Then
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
      strTsFeeGroupCode = ""
      lFrtFeeID = -1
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
          ' DB_GetInsertID returns the new key; zero or less counts as a failed insert.
          lPriConID = G_objService.DB_GetInsertID(strSQL, False)
          If lPriConID > 0 Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
            SaveToDB = True
            ' This call must follow the insert, because the generated PriConID feeds GetFeeGroupNo
            ' and the Where clauses of the follow-up update.
            MakingTsFeeGroupCode()
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If

        Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
          ' Writes every column from memory, including the totals and TsFeeGroupCode.
          strSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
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

    If lKey < 0 Then lKey = lPriConID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    Delete = False

    If G_objService.DB_IsConnect Then
      ' The load confirms the row exists and supplies the fee group code used below; on failure
      ' LoadFromDB has already cleared the object.
      If LoadFromDB(lKey) Then
        ' Both statements go to the database as one batch, separated by a line break. The first
        ' removes the condition row and, when a fee group code is set, the second removes every
        ' TsInputFee line in its fee group.
        strSQL = "Delete PriceCon Where PriConID= " & lKey & vbCrLf
        If strTsFeeGroupCode <> "" Then strSQL = strSQL & "Delete TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "'" & vbCrLf
      Else
        Delete = False
        strErrorMsg = "装载数据错误!"
        Exit Function
      End If
      If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
        ' A successful batch resets the status, and ClearData below wipes the fields, leaving an
        ' empty object with key -1.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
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

    strSQL = "Select * From PriceCon Where PriConID = " & lKey
    objRec = G_objService.DB_ExecSelectSQL(strSQL, False)

    ' No matching row returns False with no error text; LoadFromDB then clears the object.
    If objRec.EOF Then
      LoadDataFromDB = False
      objRec.Close()
      Exit Function
    End If

    LoadDataFromDB = True
    ' PriConID is not read here; LoadFromDB sets it from the key once this returns True.
    lPriceID = G_objService.SB_MyVal(objRec.Fields("PriceID").Value)
    lFrtFeeID = G_objService.SB_MyVal(objRec.Fields("FrtFeeID").Value)
    strContainerTypeNo = G_objService.SB_MyTrim(objRec.Fields("ContainerTypeNo").Value)
    strTsFeeGroupCode = G_objService.SB_MyTrim(objRec.Fields("TsFeeGroupCode").Value)
    strPriConNote = G_objService.SB_MyTrim(objRec.Fields("PriConNote").Value)
    cTotalUSD = G_objService.SB_MyVal(objRec.Fields("TotalUSD").Value)
    cTotalRMB = G_objService.SB_MyVal(objRec.Fields("TotalRMB").Value)
    cTotalHKD = G_objService.SB_MyVal(objRec.Fields("TotalHKD").Value)
    strPriFeeTypeNo = G_objService.SB_MyTrim(objRec.Fields("PriFeeTypeNo").Value)
    strPriFeeName = G_objService.SB_MyTrim(objRec.Fields("PriFeeName").Value)
    strPriFeeNote = G_objService.SB_MyTrim(objRec.Fields("PriFeeNote").Value)
    strPriFeeRate = G_objService.SB_MyTrim(objRec.Fields("PriFeeRate").Value)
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

    strSQL = "Update PriceCon Set "

    ' Every column is rewritten from memory, and the Decimal totals enter the statement as their
    ' string form.
    strSQL = strSQL & "PriceID=" & lPriceID & ","
    strSQL = strSQL & "FrtFeeID=" & lFrtFeeID & ","
    strSQL = strSQL & "ContainerTypeNo='" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
    strSQL = strSQL & "TsFeeGroupCode='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "',"
    strSQL = strSQL & "PriConNote='" & G_objService.SB_FormatSQLString(strPriConNote) & "',"
    strSQL = strSQL & "TotalUSD=" & cTotalUSD & ","
    strSQL = strSQL & "TotalRMB=" & cTotalRMB & ","
    strSQL = strSQL & "TotalHKD=" & cTotalHKD & ","
    strSQL = strSQL & "PriFeeTypeNo='" & G_objService.SB_FormatSQLString(strPriFeeTypeNo) & "',"
    strSQL = strSQL & "PriFeeName='" & G_objService.SB_FormatSQLString(strPriFeeName) & "',"
    strSQL = strSQL & "PriFeeNote='" & G_objService.SB_FormatSQLString(strPriFeeNote) & "',"
    strSQL = strSQL & "PriFeeRate='" & G_objService.SB_FormatSQLString(strPriFeeRate) & "'"

    strSQL = strSQL & " Where PriConID=" & lPriConID

    GetUpdateSQL = strSQL
  End Function

  '***** Function ***************************************************
  '*** Make InsertSQL
  Private Function GetInsertSQL() As String

    Dim strSQL As String

    ' PriConID is not listed, and SaveToDB takes the new key from DB_GetInsertID. An empty
    ' TsFeeGroupCode is stored as is and filled by MakingTsFeeGroupCode right after.
    strSQL = "Insert Into PriceCon (" _
         & "PriceID," _
         & "FrtFeeID," _
         & "ContainerTypeNo," _
         & "TsFeeGroupCode," _
         & "PriConNote," _
         & "TotalUSD," _
         & "TotalRMB," _
         & "TotalHKD," _
         & "PriFeeTypeNo," _
         & "PriFeeName," _
         & "PriFeeNote," _
         & "PriFeeRate" _
        & ") Values("

    strSQL = strSQL & lPriceID & ","
    strSQL = strSQL & lFrtFeeID & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContainerTypeNo) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriConNote) & "',"
    strSQL = strSQL & cTotalUSD & ","
    strSQL = strSQL & cTotalRMB & ","
    strSQL = strSQL & cTotalHKD & ","
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriFeeTypeNo) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriFeeName) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriFeeNote) & "',"
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPriFeeRate) & "'"

    strSQL = strSQL & ")"

    GetInsertSQL = strSQL
  End Function

  '***** Function ***************************************************
  Public Sub ClearData()

    ' Returns to an unsaved state: ids -1, texts empty, totals 0 and status OBJ_INIT.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
    lPriConID = -1
    lPriceID = -1
    lFrtFeeID = -1
    strContainerTypeNo = ""
    strTsFeeGroupCode = ""
    strPriConNote = ""
    cTotalUSD = 0
    cTotalRMB = 0
    cTotalHKD = 0
    strPriFeeTypeNo = ""
    strPriFeeName = ""
    strPriFeeNote = ""
    strPriFeeRate = ""
  End Sub

  '***** Function ***************************************************
  Private Sub SetDefaultNew()
    ClearData()
  End Sub

  '***** Function ***************************************************
  Private Sub ChangeObjStatus()
    ' Only OBJ_LOADED becomes OBJ_UPDATED, so edits to an OBJ_INIT object before its first save
    ' still lead to an insert.
    Select Case lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_LOADED
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
      Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETED
    End Select
  End Sub

  '***** Function ***************************************************
  Private Sub AfterInsert()
    Dim objFrtFee As TsInputFee

    objFrtFee = New TsInputFee
    objFrtFee.SetService(G_objService)

    objFrtFee.CurrencyType = 1
    objFrtFee.CreditDebitType = 0
    objFrtFee.AccountType = 2
    objFrtFee.FeeObjectType = 2
    objFrtFee.FeeTypeNo = G_objService.DB_GetSystemValue(6005)

    If objFrtFee.SaveToDB Then
      lFrtFeeID = objFrtFee.InputFeeID
    End If
  End Sub

  '***** Function ***************************************************
  '***Making TsFeeGroupCode
  Private Sub MakingTsFeeGroupCode()
    Dim strSQL As String
    ' An existing code, for example one set by the caller before the insert, is kept; only an
    ' empty code is generated, from the new PriConID.
    If strTsFeeGroupCode = "" Then
      strTsFeeGroupCode = modPrice.GetFeeGroupNo(1, lPriConID)
    End If
    ' Two statements go in one batch. The first stores FrtFeeID and the group code on the
    ' condition row; the second tags the TsInputFee row whose InputFeeID equals FrtFeeID with the
    ' same group number, so that fee line is summed and deleted with this condition.
    strSQL = "Update PriceCon Set FrtFeeID=" & lFrtFeeID & ",TsFeeGroupCode='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "' Where PriConID = " & lPriConID & vbCrLf
    strSQL = strSQL & "Update TsInputFee Set FeeGroupNo='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "' Where InputFeeID=" & lFrtFeeID
    ' A False result from this call leaves SaveToDB's True result unchanged, because that result
    ' is already set.
    G_objService.DB_ExecUpdateSQL(strSQL, False)
  End Sub

  '***** Function ***************************************************
  '*** Set Sub Fee Total
  Public Function SetSubFeeTotal(ByVal lPriceConID As Integer) As Boolean

    Dim objRec As New ADODB.Recordset
    Dim strSQL As String
    Dim cCurrencyType As Double

    ' Reloads when asked for another condition or when this object holds no loaded row; otherwise
    ' the in-memory fields are used, so unsaved edits on a matching object are written by the save
    ' below too.
    If lPriceConID <> lPriConID Or lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_INIT Then
      If Not LoadFromDB(lPriceConID) Then
        SetSubFeeTotal = False
        Exit Function
      End If
    End If

    ' Totals start from zero, so a condition with no fee group code is saved with all three totals
    ' at 0.
    cTotalUSD = 0
    cTotalRMB = 0
    cTotalHKD = 0

    If strTsFeeGroupCode <> "" Then

      ' Reads every TsInputFee line of the group through a static, read-only recordset.
      strSQL = "Select * from TsInputFee Where FeeGroupNo='" & G_objService.SB_FormatSQLString(strTsFeeGroupCode) & "'"
      G_objService.DB_GetRecordSet(objRec, strSQL, ADODB.CursorTypeEnum.adOpenStatic, ADODB.LockTypeEnum.adLockReadOnly, -1)

      While Not objRec.EOF
        cCurrencyType = G_objService.SB_MyVal(objRec.Fields("CurrencyType").Value)
        ' CurrencyType 1 adds to USD, 0 to RMB and 2 to HKD, and other values are skipped; lines
        ' (1, 100), (0, 50), (1, 20) and (5, 9) give TotalUSD 120, TotalRMB 50 and TotalHKD 0.
        If cCurrencyType = 1 Then
          cTotalUSD = cTotalUSD + objRec.Fields("UnitPrice").Value
        ElseIf cCurrencyType = 0 Then
          cTotalRMB = cTotalRMB + objRec.Fields("UnitPrice").Value
        ElseIf cCurrencyType = 2 Then
          cTotalHKD = cTotalHKD + objRec.Fields("UnitPrice").Value
        End If
        objRec.MoveNext()
      End While
      objRec.Close()

    End If

    ' Forced to OBJ_UPDATED so SaveToDB always writes the totals back, even for a loaded object
    ' with no other change. An OBJ_INIT object was reloaded above, so this never turns a pending
    ' insert into an update.
    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_UPDATED
    SetSubFeeTotal = SaveToDB()

  End Function

End Class
