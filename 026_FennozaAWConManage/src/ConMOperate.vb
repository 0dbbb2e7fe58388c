' Holds one ConMOperate row in memory (begin date, end date, note and its ID) with a status that
' decides what SaveToDB writes: New inserts, Changing updates, WellLoaded writes nothing.
' LoadFromDB and CopyFromDB fill the fields from the database, the property setters move a loaded
' object to Changing, and an insert also writes the new ID into the ConMCon row given as lBillKey.
' OverOperate, CalOperate and GetDayLong act on a row by key straight in the database, not through
' the loaded fields. Every database call goes through the shared G_objService, which SetService
' assigns.
Imports CalvoBex.SysConst
Imports AWSvcMain.SvcBPModule

Public Class ConMOperate
  ''' <summary>
  ''' Read by SaveToDB to choose insert, update or no write; ClearData resets it to New.
  ''' </summary>
  Private lObjStatus As SysObjStatusConstants
  Private strErrorMsg As String
  ''' <summary>
  ''' -1 means the object has no database row yet; ClearData sets it, and a successful insert
  ''' replaces it.
  ''' </summary>
  Private lConMOperateID As Integer
  Private strOperateNote As String

  Private dtBeginDate As Date
  Private dtEndDate As Date
  
  Public Sub New()
    Call SetDefaultNew()
  End Sub
  ''' <summary>
  ''' G_objService is replaced only when the given server reports a connection; otherwise the
  ''' current service is kept and False is returned.
  ''' </summary>
  Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      SetService = True
    Else
      SetService = False
    End If
  End Function

  Public Property objStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      objStatus = lObjStatus
    End Get
    Set(ByVal vNewValue As CalvoBex.SysConst.SysObjStatusConstants)
      ' Setting the status directly skips ChangeObjStatus, so callers can force a state such as
      ' Changing or ToDelete.
      If lObjStatus = vNewValue Then Exit Property
      lObjStatus = vNewValue
    End Set
  End Property
  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = strErrorMsg
    End Get
  End Property
  Public Property ConMOperateID() As Integer
    Get
      ConMOperateID = lConMOperateID
    End Get
    Set(ByVal vNewValue As Integer)
      lConMOperateID = vNewValue
    End Set
  End Property

  Public Property OperateNote() As String
    Get
      OperateNote = strOperateNote
    End Get
    Set(ByVal vNewValue As String)
      ' An unchanged value leaves the status alone; a real change goes through ChangeObjStatus,
      ' which turns WellLoaded into Changing.
      If strOperateNote = vNewValue Then Exit Property
      strOperateNote = vNewValue
      Call ChangeObjStatus()
    End Set
  End Property

  Public Property BeginDate() As Date
    Get
      BeginDate = dtBeginDate
    End Get
    Set(ByVal vNewValue As Date)
      If dtBeginDate = vNewValue Then Exit Property
      dtBeginDate = vNewValue
      Call ChangeObjStatus()
    End Set
  End Property
  Public Property EndDate() As Date
    Get
      EndDate = dtEndDate
    End Get
    Set(ByVal vNewValue As Date)
      If dtEndDate = vNewValue Then Exit Property
      dtEndDate = vNewValue
      Call ChangeObjStatus()
    End Set
  End Property

  ''' <summary>
  ''' The key defaults to the current ID. Any failure calls ClearData, so the object ends up New
  ''' with ID -1, and ErrorToString is appended to the message already held.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    If lKey < 0 Then lKey = lConMOperateID
    ' With no usable key the function returns the default False, leaves the fields alone and sets
    ' no message.
    If lKey < 0 Then Exit Function
    LoadFromDB = False
    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(lKey) Then
        ' LoadDataFromDB fills only the data fields, so the ID is stored here, once the row is
        ' found.
        lConMOperateID = lKey
        LoadFromDB = True
      Else
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    lObjStatus = SysObjStatusConstants.SysObj_WellLoaded
    Exit Function
L1:
    Call ClearData(False)
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
  End Function
  ''' <summary>
  ''' Turns a stored row into an unsaved copy: ID -1 and status New, so the next SaveToDB inserts a
  ''' new row. If the key is the current ID and the object is already WellLoaded, the fields are
  ''' reused without a reload.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    If lKey < 0 Then lKey = lConMOperateID
    If lKey < 0 Then
      CopyFromDB = False
    ElseIf lKey = lConMOperateID And lObjStatus = SysObjStatusConstants.SysObj_WellLoaded Then
      lConMOperateID = -1
      lObjStatus = SysObjStatusConstants.SysObj_New
      CopyFromDB = True
    ElseIf LoadFromDB(lKey) Then
      lConMOperateID = -1
      lObjStatus = SysObjStatusConstants.SysObj_New
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If
  End Function
  ''' <summary>
  ''' New inserts and takes its ID from DB_GetInsertID, Changing runs the update, WellLoaded returns
  ''' True without writing, and any other status fails with a message.
  ''' </summary>
  Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
    Dim sSQL As String
    On Error GoTo L1
    If G_objService.DB_IsConnect Then
      Select Case lObjStatus
        Case SysObjStatusConstants.SysObj_New
          sSQL = GetInsertSQL()
          lConMOperateID = G_objService.DB_GetInsertID(sSQL, False)
          If lConMOperateID > 0 Then
            ' Status and ID are set before the ConMCon link update, so if that update fails the
            ' object stays WellLoaded with the new ID while False is returned.
            lObjStatus = SysObjStatusConstants.SysObj_WellLoaded
            SaveToDB = True
            ' Links the new record to its ConMCon row; a failed update fails the save.
            sSQL = "Update ConMCon Set ConOperateID=" & lConMOperateID & " Where ConMConID=" & lBillKey
            If Not G_objService.DB_ExecUpdateSQL(sSQL, False) Then
              strErrorMsg = "更新数据错误!"
              GoTo L1
            End If
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If
        Case SysObjStatusConstants.SysObj_Changing
          sSQL = GetUpdateSQL()
          If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
            lObjStatus = SysObjStatusConstants.SysObj_WellLoaded
            SaveToDB = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        Case SysObjStatusConstants.SysObj_WellLoaded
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
L1:
    strErrorMsg = strErrorMsg & ErrorToString()
    SaveToDB = False
  End Function

  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    Dim sSQL As String

    On Error GoTo L1
    If lKey < 0 Then lKey = lConMOperateID
    If lKey < 0 Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    Delete = False
    If G_objService.DB_IsConnect Then
      ' A key other than the current ID deletes that row and leaves this object's fields
      ' untouched.
      sSQL = "Delete From ConMOperate Where ConMOperateID= " & lKey
      If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
        If lKey = lConMOperateID Then lObjStatus = SysObjStatusConstants.SysObj_New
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
    ' Resets the object to New with ID -1, so a later save inserts again, when its own row was
    ' deleted.
    If lKey = lConMOperateID Then Call ClearData(False)
    Exit Function
L1:
    strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
  End Function
  ''' <summary>
  ''' Only the first matching row is read. No row returns False without a message; dates pass
  ''' through DB_MyDate and the note through SB_MyTrim.
  ''' </summary>
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    Dim rsTemp As ADODB.Recordset
    Dim sSQL As String

    On Error GoTo L0
    sSQL = "Select * From ConMOperate Where ConMOperateID = " & lKey
    rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)

    If rsTemp.EOF Then
      LoadDataFromDB = False
      rsTemp.Close()
      Exit Function
    Else
      LoadDataFromDB = True
      dtBeginDate = G_objService.DB_MyDate(rsTemp.Fields("BeginDate").Value)
      dtEndDate = G_objService.DB_MyDate(rsTemp.Fields("EndDate").Value)
      strOperateNote = G_objService.SB_MyTrim(rsTemp.Fields("OperateNote").Value)
      rsTemp.Close()
    End If
    Exit Function
L0:
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadDataFromDB = False
  End Function
  
  Private Function GetUpdateSQL() As String
    Dim sSQL As String

    sSQL = "Update ConMOperate Set "
    ' Dates are written as yyyy-MM-dd text; the note is trimmed and its single quotes doubled.
    sSQL = sSQL & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd") & "',"
    sSQL = sSQL & "EndDate='" & Format(dtEndDate, "yyyy-MM-dd") & "',"

    sSQL = sSQL & "OperateNote='" & Replace(G_objService.SB_MyTrim(strOperateNote), "'", "''") & "'"

    sSQL = sSQL & " Where ConMOperateID=" & lConMOperateID
    GetUpdateSQL = sSQL
  End Function

  ''' <summary>
  ''' Builds the insert with one group of step columns per step count. With a count of 2, the fields
  ''' Op1Flag, Op1PersonNo, Op1Date, Op1Time, OpEF1Flag and then the same five for Op2 are added,
  ''' each group with the values 0,'','1900-01-01','',0.
  ''' </summary>
  Private Function GetInsertSQL() As String
    Dim sSQL As String

    Dim lMaxOperateCount As Integer
    Dim i As Integer
    Dim sFieldList As String
    Dim sValueList As String

    ' Val gives 0 for non-numeric text, and then the loop adds no step columns.
    lMaxOperateCount = Val(G_objService.DB_GetSystemValue(20000))
    For i = 1 To lMaxOperateCount
      sFieldList = sFieldList & ",Op" & i & "Flag,Op" & i & "PersonNo,Op" & i & "Date,Op" & i & "Time,OpEF" & i & "Flag"
      sValueList = sValueList & ",0,'','1900-01-01','',0"
    Next i

    sSQL = "Insert Into ConMOperate ("
    sSQL = sSQL & "BeginDate,"
    sSQL = sSQL & "EndDate,"
    sSQL = sSQL & "OperateNote" & sFieldList
    sSQL = sSQL & ") Values("
    sSQL = sSQL & "'" & Format(dtBeginDate, "yyyy-MM-dd") & "',"
    sSQL = sSQL & "'" & Format(dtEndDate, "yyyy-MM-dd") & "',"

    sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strOperateNote) & "'" & sValueList
    sSQL = sSQL & ")"
    GetInsertSQL = sSQL
  End Function

  ''' <summary>
  ''' Resets every field to its empty state: status New, ID -1, both dates 1900-01-01 and an empty
  ''' note.
  ''' </summary>
  Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
    lObjStatus = SysObjStatusConstants.SysObj_New
    lConMOperateID = -1
    dtBeginDate = CDate("1900-01-01")
    dtEndDate = CDate("1900-01-01")
    strOperateNote = ""
  End Sub
  
  Private Sub SetDefaultNew()
    Call ClearData(False)
  End Sub
  ''' <summary>
  ''' Only WellLoaded changes, to Changing; a New object stays New, so edits made before its first
  ''' save still lead to an insert.
  ''' </summary>
  Private Sub ChangeObjStatus()
    Select Case lObjStatus
      Case SysObjStatusConstants.SysObj_Changing
      Case SysObjStatusConstants.SysObj_ToDelete
      Case SysObjStatusConstants.SysObj_WellLoaded
        lObjStatus = SysObjStatusConstants.SysObj_Changing
      Case SysObjStatusConstants.SysObj_New
    End Select
  End Sub

  ''' <summary>
  ''' Marks step lIndex of row lKey as done (bOver True) or clears it (bOver False), writing
  ''' straight to the database. Blank person, date and time default to LG_GetParaStr(101), today and
  ''' the current HH:mm. On failure the message is replaced by the SQL text.
  ''' </summary>
  Public Function OverOperate(ByVal bForce As Boolean, ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal bOver As Boolean = True, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "", Optional ByVal strOpTime As String = "", Optional ByVal lFullEmptyFlag As Integer = 1) As Boolean
    Dim sSQL As String
    Dim lFlag As Integer
    Dim sAnd As String

    ' Keys below 1 return False and set no message.
    If lKey < 1 Then
      OverOperate = False
      Exit Function
    End If
    If bOver = True Then
      lFlag = 1
      If strOpPersonNo = "" Then strOpPersonNo = G_objService.LG_GetParaStr(101)
      ' Today is turned into a string by the yyyy-MM-dd format used elsewhere.
      If strOpDate = "" Then strOpDate = Format(Today, "yyyy-MM-dd")
      If strOpTime = "" Then strOpTime = Format(Now, "HH:mm")
    Else
      lFlag = 0
      strOpPersonNo = ""
      strOpDate = "1900-01-01"
      strOpTime = ""
    End If
    sSQL = "Update ConMOperate Set "
    If strNote <> "" Then
      ' Appends the note to the stored note, separated by a space: strNote "ok" gives
      ' OperateNote=OperateNote+' ok'.
      sSQL = sSQL & "OperateNote=OperateNote+' " & Replace(strNote, "'", "''") & "',"
    End If
    sSQL = sSQL & "Op" & lIndex & "Flag=" & lFlag & ","
    sSQL = sSQL & "Op" & lIndex & "PersonNo='" & Replace(G_objService.SB_MyTrim(strOpPersonNo), "'", "''") & "',"
    sSQL = sSQL & "Op" & lIndex & "Date='" & Replace(strOpDate, "'", "''") & "',"
    sSQL = sSQL & "Op" & lIndex & "Time='" & Replace(strOpTime, "'", "''") & "',"
    sSQL = sSQL & "OpEF" & lIndex & "Flag=" & lFullEmptyFlag
    sSQL = sSQL & " Where ConMOperateID=" & lKey & sAnd
    OverOperate = G_objService.DB_ExecUpdateSQL(sSQL, False)
    If OverOperate = False Then strErrorMsg = sSQL
  End Function
  ''' <summary>
  ''' With bCancel True, step lIndex is cleared: flag 0, empty person and time, date 1900-01-01.
  ''' With bCancel False, the given values are written as they are and the flag becomes 0.
  ''' </summary>
  Public Function CalOperate(ByVal bForce As Boolean, ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal strNote As String = "", Optional ByVal bCancel As Boolean = True, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "", Optional ByVal strOpTime As String = "", Optional ByVal lFullEmptyFlag As Integer = 0) As Boolean
    Dim sSQL As String
    Dim lFlag As Integer
    Dim sAnd As String

    If lKey < 1 Then
      CalOperate = False
      Exit Function
    End If
    If bCancel = True Then
      lFlag = 0
      If strOpPersonNo <> "" Then strOpPersonNo = ""
      strOpDate = "1900-01-01"
      If strOpTime <> "" Then strOpTime = ""
      ' Limits the cancel to a step that is currently set: lIndex 3 gives " And Op3Flag=1", so a
      ' row whose Op3Flag is not 1 does not match.
      sAnd = " And Op" & lIndex & "Flag=1"
    End If
    sSQL = "Update ConMOperate Set "
    sSQL = sSQL & "Op" & lIndex & "Flag=" & lFlag & ","
    sSQL = sSQL & "Op" & lIndex & "PersonNo='" & Replace(strOpPersonNo, "'", "''") & "',"
    sSQL = sSQL & "Op" & lIndex & "Date='" & Replace(strOpDate, "'", "''") & "',"
    sSQL = sSQL & "Op" & lIndex & "Time='" & Replace(strOpTime, "'", "''") & "',"
    sSQL = sSQL & "OpEF" & lIndex & "Flag=" & lFullEmptyFlag

    sSQL = sSQL & " Where ConMOperateID=" & lKey & sAnd
    CalOperate = G_objService.DB_ExecUpdateSQL(sSQL, False)
    If CalOperate = False Then strErrorMsg = sSQL
  End Function

  ''' <summary>
  ''' Finds the container behind the operate row through ConMCon, ConMImEx and ConMTContainer,
  ''' counts the days from Op{lIdxFrom}Date to Op{lIdxTo}Date and records a rent fee. A 5-day gap
  ''' with DayRentFee 20 gives a FeeAmount of 100 and returns 1 if the fee saves, or 5 if it does
  ''' not.
  ''' </summary>
  Public Function GetDayLong(ByVal lKey As Integer, ByVal lIdxFrom As Integer, ByVal lIdxTo As Integer, ByVal lType As Integer) As Integer
    Dim objOrderFee As New AWSvcMain.SvcOrderFee
    Dim rsTemp As ADODB.Recordset
    Dim sSQL As String

    Dim sFieldFrom As String
    Dim sFieldTo As String

    Dim lDayLong As Integer
    lDayLong = 0
    sSQL = "Select OrderBillID,ConMTContainer.DayRentFee,ConMTContainer.OwnerNo,ConMOperate.* from " & _
      " ConMCon,ConMImEx,ConMOperate,ConMTContainer Where " & _
      "ConMCon.ContainerCode=ConMTContainer.ContainerCode And " & _
      "ConMCon.ConOperateID=ConMOperate.ConMOperateID And " & _
      "ConMCon.ImportID=ConMImEx.ConMImExID And (ConMOperate.ConMOperateID=" & _
      lKey & ")"
    rsTemp = G_objService.DB_ExecSelectSQL(sSQL, False)
    ' No joined row, for example when ConMCon has no link or no container, returns 0 with a
    ' message.
    If rsTemp.EOF = False Then
      sFieldFrom = "Op" & lIdxFrom & "Date"
      sFieldTo = "Op" & lIdxTo & "Date"
      lDayLong = DateDiff(DateInterval.Day, CDate(rsTemp.Fields(sFieldFrom).Value), _
        CDate(rsTemp.Fields(sFieldTo).Value))
      ' Zero, negative and very large gaps are rejected; a step still at the 1900-01-01
      ' placeholder date falls outside this range.
      If lDayLong > 0 And lDayLong < 30000 Then
        objOrderFee.SetService(G_objService)
        objOrderFee.OrderBillID = G_objService.SB_MyVal(rsTemp.Fields("OrderBillID").Value)
        objOrderFee.FeeObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("OwnerNo").Value)
        ' The fee type comes from system value 20050, and the fee object is the container's owner.
        objOrderFee.FeeTypeNo = G_objService.DB_GetSystemValue(20050)
        objOrderFee.CurrencyType = 0
        objOrderFee.CreditDebitType = 0
        objOrderFee.AccountType = 2
        objOrderFee.UnitPrice = G_objService.SB_MyVal(rsTemp.Fields("DayRentFee").Value)
        objOrderFee.Unit = G_objService.SB_MyVal(lDayLong)
        objOrderFee.FeeAmount = objOrderFee.UnitPrice * objOrderFee.Unit
        If objOrderFee.SaveToDB() Then
          lDayLong = 1
        End If
      Else
        strErrorMsg = "租箱时间不对!"
      End If
    Else
      strErrorMsg = "未找到对应的箱子!"
    End If
    ' The recordset is closed on both the found and the not-found path before the result is
    ' returned.
    rsTemp.Close()
    GetDayLong = lDayLong
  End Function

End Class
