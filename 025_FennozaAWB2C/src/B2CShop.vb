''' <summary>
''' Holds one row of the B2CShop table in memory and moves it to and from the database through the
''' inherited G_objService, using lObjStatus to record whether the row is new, loaded or edited.
''' SetService attaches a connected service. LoadFromDB, by ShopID or by SID, fills the fields
''' through LoadDataFromDB and marks the object loaded; CopyFromDB does the same but drops the key
''' so the data is saved as a new row. Property setters that change a value call ChangeObjStatus,
''' which turns a loaded object into an edited one. SaveToDB then runs GetInsertSQL for a cleared
''' object, GetUpdateSQL for an edited one, and nothing for an unchanged loaded one. ClearData
''' resets every field and is used by the constructor, by Delete and on load failures.
''' </summary>
Public Class B2CShop
  Inherits CalvoBex.SysBaseCargo
  ''' <summary>
  ''' Drives SaveToDB: enuClearCompleted inserts, enuChangeCompleted updates, enuLoadCompleted does
  ''' nothing, and any other value is an error. Successful loads and saves set enuLoadCompleted;
  ''' ClearData, CopyFromDB and Delete set enuClearCompleted.
  ''' </summary>
  Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
  ''' <summary>
  ''' Failure paths append to this text, and no method in this class resets it, ClearData included.
  ''' After several failures it holds every message in order, so read it right after a False return
  ''' and expect earlier text in front.
  ''' </summary>
  Private strErrorMsg As String
  ''' <summary>
  ''' A value of -1 means no database row. The insert path in SaveToDB sets it from DB_GetInsertID.
  ''' It is the WHERE key in GetUpdateSQL and the default key for LoadFromDB, CopyFromDB and Delete.
  ''' </summary>
  Private lShopID As Integer
  Private strCustomerNo As String
  Private strSessionKey As String
  Private strShopName As String
  Private dtMakingDate As Date
  Private strMakingPersonNo As String
  Private lShopType As Integer
  Private strShopDesc As String
  Private strSID As String
  Private dtCreateDate As Date
  Private dtModifyDate As Date
  Private strShopTitle As String
  Private strInnerDesc As String
  Private strB2CFromCompany As String
  Private strB2CFromPsn As String
  Private strB2CFromMobile As String
  Private strB2CFromZIP As String
  Private strB2CFromAddr As String
  Private strB2CFromProvinceNo As String
  Private strB2CFromCityNo As String
  Private strB2CFromAreaNo As String
  Private strB2CFromNote As String
  Private lValidFlag As Integer
  Private lMasterID As Integer
  Private strExprFeeGrpNo As String
  Private strPrcFeeGrpNo As String
  Private strPromoteNo As String
  Private strWareHouseNo As String
  Private strB2CFromPhone As String
  ''' <summary>
  ''' Starts in the cleared state with ShopID -1, so the first SaveToDB on a fresh object runs an
  ''' INSERT.
  ''' </summary>
  Public Sub New()
    Call SetDefaultNew()
  End Sub
  ''' <summary>
  ''' Keeps the current service and returns False when objSvc reports no connection. Every load,
  ''' save and delete below works through G_objService.
  ''' </summary>
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    If objSvc.DB_IsConnect() = True Then
      Me.G_objService = objSvc
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Assigning here skips ChangeObjStatus's rules. For example, setting enuChangeCompleted on a
  ''' loaded object makes the next SaveToDB run an UPDATE even though no field changed.
  ''' </summary>
  Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
    Get
      ObjStatus = Me.lObjStatus
    End Get
    Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
      If Me.lObjStatus = Value Then
        Exit Property
      End If
      Me.lObjStatus = Value
    End Set
  End Property

  Public ReadOnly Property ErrorMessage() As String
    Get
      ErrorMessage = Me.strErrorMsg
    End Get
  End Property

  ''' <summary>
  ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key alone keeps
  ''' the current state. On a loaded object, setting ShopID to 7 and then changing ShopName makes
  ''' SaveToDB send an UPDATE with Where ShopID=7.
  ''' </summary>
  Public Property ShopID() As Integer
    Get
      ShopID = Me.lShopID
    End Get
    Set(ByVal value As Integer)
      Me.lShopID = value
    End Set
  End Property

  Public Property CustomerNo() As String
    Get
      CustomerNo = Me.strCustomerNo
    End Get
    Set(ByVal value As String)
      ' The equality test runs before the store, so assigning the current value does not mark the
      ' object as edited. Example: a loaded object with CustomerNo "A1" stays enuLoadCompleted
      ' when given "A1" again, and SaveToDB returns True without SQL; giving it "A2" moves it to
      ' enuChangeCompleted. VB string comparison treats Nothing as equal to "", so Nothing
      ' assigned over "" counts as no change.
      If Me.strCustomerNo = value Then
        Exit Property
      End If
      Me.strCustomerNo = value
      ' Every setter below follows the same compare, store, then ChangeObjStatus order.
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property SessionKey() As String
    Get
      SessionKey = Me.strSessionKey
    End Get
    Set(ByVal value As String)
      If Me.strSessionKey = value Then
        Exit Property
      End If
      Me.strSessionKey = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ShopName() As String
    Get
      ShopName = Me.strShopName
    End Get
    Set(ByVal value As String)
      If Me.strShopName = value Then
        Exit Property
      End If
      Me.strShopName = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property MakingDate() As Date
    Get
      MakingDate = Me.dtMakingDate
    End Get
    Set(ByVal value As Date)
      ' Dates compare by value; a cleared object holds 1900-01-01 here, as set by ClearData.
      If Me.dtMakingDate = value Then
        Exit Property
      End If
      Me.dtMakingDate = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property MakingPersonNo() As String
    Get
      MakingPersonNo = Me.strMakingPersonNo
    End Get
    Set(ByVal value As String)
      If Me.strMakingPersonNo = value Then
        Exit Property
      End If
      Me.strMakingPersonNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ShopType() As Integer
    Get
      ShopType = Me.lShopType
    End Get
    Set(ByVal value As Integer)
      If Me.lShopType = value Then
        Exit Property
      End If
      Me.lShopType = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ShopDesc() As String
    Get
      ShopDesc = Me.strShopDesc
    End Get
    Set(ByVal value As String)
      If Me.strShopDesc = value Then
        Exit Property
      End If
      Me.strShopDesc = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property SID() As String
    Get
      SID = Me.strSID
    End Get
    Set(ByVal value As String)
      If Me.strSID = value Then
        Exit Property
      End If
      Me.strSID = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property CreateDate() As Date
    Get
      CreateDate = Me.dtCreateDate
    End Get
    Set(ByVal value As Date)
      If Me.dtCreateDate = value Then
        Exit Property
      End If
      Me.dtCreateDate = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ModifyDate() As Date
    Get
      ModifyDate = Me.dtModifyDate
    End Get
    Set(ByVal value As Date)
      If Me.dtModifyDate = value Then
        Exit Property
      End If
      Me.dtModifyDate = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ShopTitle() As String
    Get
      ShopTitle = Me.strShopTitle
    End Get
    Set(ByVal value As String)
      If Me.strShopTitle = value Then
        Exit Property
      End If
      Me.strShopTitle = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property InnerDesc() As String
    Get
      InnerDesc = Me.strInnerDesc
    End Get
    Set(ByVal value As String)
      If Me.strInnerDesc = value Then
        Exit Property
      End If
      Me.strInnerDesc = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromCompany() As String
    Get
      B2CFromCompany = Me.strB2CFromCompany
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromCompany = value Then
        Exit Property
      End If
      Me.strB2CFromCompany = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromPsn() As String
    Get
      B2CFromPsn = Me.strB2CFromPsn
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromPsn = value Then
        Exit Property
      End If
      Me.strB2CFromPsn = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromMobile() As String
    Get
      B2CFromMobile = Me.strB2CFromMobile
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromMobile = value Then
        Exit Property
      End If
      Me.strB2CFromMobile = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromZIP() As String
    Get
      B2CFromZIP = Me.strB2CFromZIP
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromZIP = value Then
        Exit Property
      End If
      Me.strB2CFromZIP = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromAddr() As String
    Get
      B2CFromAddr = Me.strB2CFromAddr
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromAddr = value Then
        Exit Property
      End If
      Me.strB2CFromAddr = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromProvinceNo() As String
    Get
      B2CFromProvinceNo = Me.strB2CFromProvinceNo
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromProvinceNo = value Then
        Exit Property
      End If
      Me.strB2CFromProvinceNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromCityNo() As String
    Get
      B2CFromCityNo = Me.strB2CFromCityNo
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromCityNo = value Then
        Exit Property
      End If
      Me.strB2CFromCityNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromAreaNo() As String
    Get
      B2CFromAreaNo = Me.strB2CFromAreaNo
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromAreaNo = value Then
        Exit Property
      End If
      Me.strB2CFromAreaNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromNote() As String
    Get
      B2CFromNote = Me.strB2CFromNote
    End Get
    Set(ByVal value As String)
      If Me.strB2CFromNote = value Then
        Exit Property
      End If
      Me.strB2CFromNote = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ValidFlag() As Integer
    Get
      ValidFlag = Me.lValidFlag
    End Get
    Set(ByVal value As Integer)
      ' ClearData sets this to 1, so a new object is saved with ValidFlag 1 unless it is changed.
      ' It is written unquoted in both SQL builders.
      If Me.lValidFlag = value Then
        Exit Property
      End If
      Me.lValidFlag = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property MasterID() As Integer
    Get
      MasterID = Me.lMasterID
    End Get
    Set(ByVal value As Integer)
      ' ClearData sets this to -1. An unchanged new object is therefore inserted with MasterID -1,
      ' written as a bare number.
      If Me.lMasterID = value Then
        Exit Property
      End If
      Me.lMasterID = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property ExprFeeGrpNo() As String
    Get
      ExprFeeGrpNo = Me.strExprFeeGrpNo
    End Get
    Set(ByVal value As String)
      If Me.strExprFeeGrpNo = value Then
        Exit Property
      End If
      Me.strExprFeeGrpNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property PrcFeeGrpNo() As String
    Get
      PrcFeeGrpNo = Me.strPrcFeeGrpNo
    End Get
    Set(ByVal value As String)
      If Me.strPrcFeeGrpNo = value Then
        Exit Property
      End If
      Me.strPrcFeeGrpNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property PromoteNo() As String
    Get
      PromoteNo = Me.strPromoteNo
    End Get
    Set(ByVal value As String)
      If Me.strPromoteNo = value Then
        Exit Property
      End If
      Me.strPromoteNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property WareHouseNo() As String
    Get
      WareHouseNo = Me.strWareHouseNo
    End Get
    Set(ByVal value As String)
      If Me.strWareHouseNo = value Then
        Exit Property
      End If
      Me.strWareHouseNo = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  Public Property B2CFromPhone() As String
    Get
      B2CFromPhone = Me.strB2CFromPhone
    End Get
    Set(ByVal value As String)
      ' This is the last column in both SQL builders. Adding or reordering a column means editing
      ' GetInsertSQL's name and value lists, GetUpdateSQL, LoadDataFromDB and ClearData together.
      If Me.strB2CFromPhone = value Then
        Exit Property
      End If
      Me.strB2CFromPhone = value
      Call Me.ChangeObjStatus()
    End Set
  End Property

  ''' <summary>
  ''' Reloads the row for lKey into this object and returns True only when the row was read. Any
  ''' other outcome clears the object.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    ' The default -1 means "use the current key". For example, LoadFromDB() on an object that
    ' holds ShopID 12 reloads row 12.
    If lKey < 0 Then
      lKey = Me.lShopID
    End If
    ' The key is still negative, for example on a fresh or cleared object with ShopID -1. The
    ' method then returns False without setting a message and without clearing.
    If lKey < 0 Then
      Return False
    End If
    Dim bReturn As Boolean = False
    If Me.G_objService.DB_IsConnect Then
      If Me.LoadDataFromDB(lKey) Then
        ' The key is stored only after the read succeeds, so it always matches the loaded row.
        Me.lShopID = lKey
        bReturn = True
      Else
        ' Reached when the row is missing or a field failed to read. The handler calls ClearData,
        ' so a failed reload also discards any unsaved edits.
        GoTo L1
      End If
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' Only the success path gets here. It marks the object as loaded and unchanged, so the next
    ' SaveToDB is a no-op until a setter changes a value.
    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
    Return bReturn
L1:
    Call Me.ClearData()
    ' Appends the text of the current runtime error, if there is one, after any message set above.
    Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' The parameter shadows the field of the same name, so inside this method strSID is the argument
  ''' and not the stored SID.
  ''' </summary>
  Public Function LoadFromDB(ByVal strSID As String) As Boolean
    On Error GoTo L0
    ' An empty SID is rejected with a message. A Nothing argument raises on .Length and goes to
    ' L0, which clears the object.
    If strSID.Length = 0 Then
      Me.strErrorMsg = "strSID不能为空!"
      Return False
    End If
    ' The SID is passed through SB_FormatSQLString before it is placed in quotes. Only the first
    ' row returned is used if several rows share the SID.
    Dim rsTemp As ADODB.Recordset = Me.G_objService.DB_ExecSelectSQL("Select ShopID From B2CShop Where SID='" & Me.G_objService.SB_FormatSQLString(strSID) & "'", False)
    If rsTemp.EOF = False Then
      Dim lFoundID As Integer = Me.G_objService.SB_MyVal(rsTemp.Fields("ShopID").Value)
      rsTemp.Close()
      ' If the row load fails, control leaves through Exit Function below and returns the default
      ' False without calling ClearData. In that case any message comes from LoadDataFromDB.
      If Me.LoadDataFromDB(lFoundID) Then
        Me.lShopID = lFoundID
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
        Return True
      End If
    Else
      ' No matching SID returns False with no message and leaves the current data in place, unlike
      ' the key-based overload.
      rsTemp.Close()
      Return False
    End If
    Exit Function
L0:
    ' The recordset may already have been closed above, so it is closed again only when still
    ' open.
    If rsTemp IsNot Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
    Call Me.ClearData()
    Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Loads a row as a template for a new record. On success the fields hold the row's values, but
  ''' the object is in the cleared state, so SaveToDB inserts them as a new row.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
    If lKey < 0 Then
      lKey = Me.lShopID
    End If
    If lKey < 0 Then
      Return False
    End If
    ' The row for this key is already loaded and unedited; any edit would have moved the state to
    ' enuChangeCompleted. Only the state is flipped and nothing is read. The key is kept here, and
    ' the insert in SaveToDB replaces it.
    If lKey = Me.lShopID And Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted Then
      Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
      Return True
    End If
    If Me.LoadFromDB(lKey) Then
      ' LoadFromDB set the key and enuLoadCompleted; both are undone. Example: copying row 12
      ' leaves ShopID -1 and enuClearCompleted, and SaveToDB then inserts and sets ShopID to the
      ' new key.
      Me.lShopID = -1
      Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Writes the object according to lObjStatus and returns True on success. A successful insert or
  ''' update leaves the object in enuLoadCompleted, so calling it twice in a row writes only once.
  ''' </summary>
  Public Function SaveToDB() As Boolean
    On Error GoTo L1
    Dim bReturn As Boolean
    If Me.G_objService.DB_IsConnect Then
      Dim strSql As String
      Select Case Me.lObjStatus
        Case CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
          strSql = Me.GetInsertSQL
          ' DB_GetInsertID runs the INSERT and returns the new key. Only a positive key counts as
          ' success.
          Me.lShopID = Me.G_objService.DB_GetInsertID(strSql, False)
          If Me.lShopID > 0 Then
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
            bReturn = True
          Else
            Me.strErrorMsg = "新增数据错误!"
            GoTo L1
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.enuChangeCompleted
          strSql = Me.GetUpdateSQL
          If Me.G_objService.DB_ExecUpdateSQL(strSql, False) Then
            Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
            bReturn = True
          Else
            Me.strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        Case CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
          ' A loaded object with no edits is already in step with the database, so it succeeds
          ' without SQL.
          bReturn = True
        ' Any other state is refused with a message, including enuDeleteCompleted.
        Case Else
          Me.strErrorMsg = "当前对象状态错误!"
          GoTo L1
      End Select
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    Return bReturn
L1:
    ' The failure path leaves the fields and state as they were, so the caller can retry after
    ' fixing the cause.
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    Return False

  End Function


  ''' <summary>
  ''' Deletes the row for lKey, which defaults to the current ShopID, and returns True only when the
  ''' DELETE reports success.
  ''' </summary>
  Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
    On Error GoTo L1
    If lKey < 0 Then
      lKey = Me.lShopID
    End If
    ' No usable key: sets a message and returns False without touching the database or the state.
    If lKey < 0 Then
      Dim bNoKey As Boolean = False
      Me.strErrorMsg = "请输入编号!"
      Return bNoKey
    End If
    Dim bReturn As Boolean = False
    If Me.G_objService.DB_IsConnect Then
      Dim strSql As String = "Delete From B2CShop Where ShopID= " & lKey
      If Me.G_objService.DB_ExecUpdateSQL(strSql, False) Then
        ' On success this object is always cleared afterwards, even when lKey named a different
        ' row than the one held. Delete(5) on an object holding row 9 therefore also wipes the
        ' in-memory data for row 9.
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
        bReturn = True
      Else
        Me.strErrorMsg = "删除数据错误!"
        GoTo L1
      End If
      bReturn = True
    Else
      Me.strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If
    ' ClearData leaves ShopID -1 and enuClearCompleted. A later SaveToDB on the same object
    ' inserts a new row of default values.
    Me.ClearData()
    Return bReturn
L1:
    ' Unlike the load methods, a failed delete keeps the current data.
    Me.strErrorMsg = Me.strErrorMsg + ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Copies one row into the backing fields directly, so the setters and ChangeObjStatus are
  ''' skipped. The callers set lShopID and lObjStatus themselves.
  ''' </summary>
  Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
    On Error GoTo L0
    Dim rsTemp As ADODB.Recordset = Me.G_objService.DB_ExecSelectSQL("Select * From B2CShop Where ShopID = " & lKey, False)
    ' No row for the key gives False with no message. The callers decide whether to clear.
    If rsTemp.EOF Then
      rsTemp.Close()
      Return False
    End If
    ' The result is set to True before the fields are read. A field that fails to read jumps to
    ' L0, which returns False while the fields read earlier keep their new values.
    LoadDataFromDB = True
    Me.strCustomerNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
    Me.strSessionKey = Me.G_objService.SB_MyTrim(rsTemp.Fields("SessionKey").Value)
    Me.strShopName = Me.G_objService.SB_MyTrim(rsTemp.Fields("ShopName").Value)
    Me.dtMakingDate = Me.G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
    Me.strMakingPersonNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
    Me.lShopType = Me.G_objService.SB_MyVal(rsTemp.Fields("ShopType").Value)
    Me.strShopDesc = Me.G_objService.SB_MyTrim(rsTemp.Fields("ShopDesc").Value)
    Me.strSID = Me.G_objService.SB_MyTrim(rsTemp.Fields("SID").Value)
    Me.dtCreateDate = Me.G_objService.DB_MyDate(rsTemp.Fields("CreateDate").Value)
    Me.dtModifyDate = Me.G_objService.DB_MyDate(rsTemp.Fields("ModifyDate").Value)
    Me.strShopTitle = Me.G_objService.SB_MyTrim(rsTemp.Fields("ShopTitle").Value)
    Me.strInnerDesc = Me.G_objService.SB_MyTrim(rsTemp.Fields("InnerDesc").Value)
    Me.strB2CFromCompany = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromCompany").Value)
    Me.strB2CFromPsn = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromPsn").Value)
    Me.strB2CFromMobile = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromMobile").Value)
    Me.strB2CFromZIP = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromZIP").Value)
    Me.strB2CFromAddr = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromAddr").Value)
    Me.strB2CFromProvinceNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromProvinceNo").Value)
    Me.strB2CFromCityNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromCityNo").Value)
    Me.strB2CFromAreaNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromAreaNo").Value)
    Me.strB2CFromNote = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromNote").Value)
    Me.lValidFlag = Me.G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
    Me.lMasterID = Me.G_objService.SB_MyVal(rsTemp.Fields("MasterID").Value)
    Me.strExprFeeGrpNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("ExprFeeGrpNo").Value)
    Me.strPrcFeeGrpNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("PrcFeeGrpNo").Value)
    Me.strPromoteNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("PromoteNo").Value)
    Me.strWareHouseNo = Me.G_objService.SB_MyTrim(rsTemp.Fields("WareHouseNo").Value)
    Me.strB2CFromPhone = Me.G_objService.SB_MyTrim(rsTemp.Fields("B2CFromPhone").Value)
    ' Every column named above must be present in the SELECT * result, or reading it raises and
    ' goes to L0.
    rsTemp.Close()
    Exit Function
L0:
    If rsTemp IsNot Nothing AndAlso rsTemp.State <> ADODB.ObjectStateEnum.adStateClosed Then rsTemp.Close()
    Me.strErrorMsg = Me.strErrorMsg & ErrorToString()
    Return False
  End Function

  ''' <summary>
  ''' Builds an UPDATE that writes all 28 data columns at once, not just the changed ones. Text goes
  ''' through SB_FormatSQLString inside quotes, integers are written bare, and dates use a fixed
  ''' yyyy-MM-dd HH:mm:ss pattern. A cleared date becomes '1900-01-01 00:00:00'.
  ''' </summary>
  Private Function GetUpdateSQL() As String
    Dim strSql As String = "Update B2CShop Set "
    strSql = strSql & "CustomerNo='" & Me.G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
    strSql = strSql & "SessionKey='" & Me.G_objService.SB_FormatSQLString(Me.strSessionKey) & "',"
    strSql = strSql & "ShopName='" & Me.G_objService.SB_FormatSQLString(Me.strShopName) & "',"
    strSql = strSql & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "MakingPersonNo='" & Me.G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
    strSql = strSql & "ShopType=" & Me.lShopType & ","
    strSql = strSql & "ShopDesc='" & Me.G_objService.SB_FormatSQLString(Me.strShopDesc) & "',"
    strSql = strSql & "SID='" & Me.G_objService.SB_FormatSQLString(Me.strSID) & "',"
    strSql = strSql & "CreateDate='" & Format(Me.dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "ModifyDate='" & Format(Me.dtModifyDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "ShopTitle='" & Me.G_objService.SB_FormatSQLString(Me.strShopTitle) & "',"
    strSql = strSql & "InnerDesc='" & Me.G_objService.SB_FormatSQLString(Me.strInnerDesc) & "',"
    strSql = strSql & "B2CFromCompany='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromCompany) & "',"
    strSql = strSql & "B2CFromPsn='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromPsn) & "',"
    strSql = strSql & "B2CFromMobile='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromMobile) & "',"
    strSql = strSql & "B2CFromZIP='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromZIP) & "',"
    strSql = strSql & "B2CFromAddr='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromAddr) & "',"
    strSql = strSql & "B2CFromProvinceNo='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromProvinceNo) & "',"
    strSql = strSql & "B2CFromCityNo='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromCityNo) & "',"
    strSql = strSql & "B2CFromAreaNo='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromAreaNo) & "',"
    strSql = strSql & "B2CFromNote='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromNote) & "',"
    strSql = strSql & "ValidFlag=" & Me.lValidFlag & ","
    strSql = strSql & "MasterID=" & Me.lMasterID & ","
    strSql = strSql & "ExprFeeGrpNo='" & Me.G_objService.SB_FormatSQLString(Me.strExprFeeGrpNo) & "',"
    strSql = strSql & "PrcFeeGrpNo='" & Me.G_objService.SB_FormatSQLString(Me.strPrcFeeGrpNo) & "',"
    strSql = strSql & "PromoteNo='" & Me.G_objService.SB_FormatSQLString(Me.strPromoteNo) & "',"
    strSql = strSql & "WareHouseNo='" & Me.G_objService.SB_FormatSQLString(Me.strWareHouseNo) & "',"
    ' The last column has no trailing comma, because the WHERE clause follows directly.
    strSql = strSql & "B2CFromPhone='" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromPhone) & "'"
    ' SaveToDB calls this only in enuChangeCompleted, which ChangeObjStatus reaches only from a
    ' loaded state. lShopID then holds the key of the row that was loaded or inserted.
    strSql = strSql & " Where ShopID=" & Me.lShopID
    Return strSql
  End Function

  ''' <summary>
  ''' Builds an INSERT for the same 28 columns as GetUpdateSQL, leaving ShopID out so the database
  ''' assigns it. Names and values match by position, so the nth name pairs with the nth value.
  ''' </summary>
  Private Function GetInsertSQL() As String
    Dim strSql As String = "Insert Into B2CShop ("
    strSql = strSql & "CustomerNo,"
    strSql = strSql & "SessionKey,"
    strSql = strSql & "ShopName,"
    strSql = strSql & "MakingDate,"
    strSql = strSql & "MakingPersonNo,"
    strSql = strSql & "ShopType,"
    strSql = strSql & "ShopDesc,"
    strSql = strSql & "SID,"
    strSql = strSql & "CreateDate,"
    strSql = strSql & "ModifyDate,"
    strSql = strSql & "ShopTitle,"
    strSql = strSql & "InnerDesc,"
    strSql = strSql & "B2CFromCompany,"
    strSql = strSql & "B2CFromPsn,"
    strSql = strSql & "B2CFromMobile,"
    strSql = strSql & "B2CFromZIP,"
    strSql = strSql & "B2CFromAddr,"
    strSql = strSql & "B2CFromProvinceNo,"
    strSql = strSql & "B2CFromCityNo,"
    strSql = strSql & "B2CFromAreaNo,"
    strSql = strSql & "B2CFromNote,"
    strSql = strSql & "ValidFlag,"
    strSql = strSql & "MasterID,"
    strSql = strSql & "ExprFeeGrpNo,"
    strSql = strSql & "PrcFeeGrpNo,"
    strSql = strSql & "PromoteNo,"
    strSql = strSql & "WareHouseNo,"
    strSql = strSql & "B2CFromPhone"
    ' The values below must keep exactly the order of the column names above, using the same
    ' quoting and date format as GetUpdateSQL.
    strSql = strSql & ") Values("
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strCustomerNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strSessionKey) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strShopName) & "',"
    strSql = strSql & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
    strSql = strSql & Me.lShopType & ","
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strShopDesc) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strSID) & "',"
    strSql = strSql & "'" & Format(Me.dtCreateDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & Format(Me.dtModifyDate, "yyyy-MM-dd HH:mm:ss") & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strShopTitle) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strInnerDesc) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromCompany) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromPsn) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromMobile) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromZIP) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromAddr) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromProvinceNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromCityNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromAreaNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromNote) & "',"
    strSql = strSql & Me.lValidFlag & ","
    strSql = strSql & Me.lMasterID & ","
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strExprFeeGrpNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strPrcFeeGrpNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strPromoteNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strWareHouseNo) & "',"
    strSql = strSql & "'" & Me.G_objService.SB_FormatSQLString(Me.strB2CFromPhone) & "'"
    strSql = strSql & ")"
    Return strSql
  End Function

  ''' <summary>
  ''' Resets every data field to its default and the key to -1. Text becomes "", dates become
  ''' 1900-01-01, ShopType becomes 0, ValidFlag becomes 1 and MasterID becomes -1. strErrorMsg is
  ''' left untouched.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    ' The backing fields are written directly, so none of these assignments can move the state
    ' away from enuClearCompleted.
    Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
    Me.lShopID = -1
    Me.strCustomerNo = ""
    Me.strSessionKey = ""
    Me.strShopName = ""
    Me.dtMakingDate = CDate("1900-01-01")
    Me.strMakingPersonNo = ""
    Me.lShopType = 0
    Me.strShopDesc = ""
    Me.strSID = ""
    Me.dtCreateDate = CDate("1900-01-01")
    Me.dtModifyDate = CDate("1900-01-01")
    Me.strShopTitle = ""
    Me.strInnerDesc = ""
    Me.strB2CFromCompany = ""
    Me.strB2CFromPsn = ""
    Me.strB2CFromMobile = ""
    Me.strB2CFromZIP = ""
    Me.strB2CFromAddr = ""
    Me.strB2CFromProvinceNo = ""
    Me.strB2CFromCityNo = ""
    Me.strB2CFromAreaNo = ""
    Me.strB2CFromNote = ""
    Me.lValidFlag = 1
    Me.lMasterID = -1
    Me.strExprFeeGrpNo = ""
    Me.strPrcFeeGrpNo = ""
    Me.strPromoteNo = ""
    Me.strWareHouseNo = ""
    Me.strB2CFromPhone = ""
  End Sub

  ''' <summary>
  ''' Called only from the constructor, so a new object starts from the same defaults ClearData
  ''' gives.
  ''' </summary>
  Private Sub SetDefaultNew()
    Call Me.ClearData()
  End Sub

  ''' <summary>
  ''' Only enuLoadCompleted changes, to enuChangeCompleted. A cleared object stays cleared, so
  ''' editing a new or copied object still leads to an INSERT. An edited object stays edited, and
  ''' enuDeleteCompleted is left as it is.
  ''' </summary>
  Private Sub ChangeObjStatus()
    Select Case Me.lObjStatus
      Case CalvoBex.SysConst.SysObjStatusConstants.enuClearCompleted
      Case CalvoBex.SysConst.SysObjStatusConstants.enuChangeCompleted
      Case CalvoBex.SysConst.SysObjStatusConstants.enuLoadCompleted
        Me.lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.enuChangeCompleted
      Case CalvoBex.SysConst.SysObjStatusConstants.enuDeleteCompleted
    End Select
  End Sub

End Class
