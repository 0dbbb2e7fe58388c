' Maps one row of the WXMTUser table, keyed by WXUserID, to an object with one property per
' column, and tracks whether that object must be inserted, updated or left alone on save. The
' status field drives the flow. ClearData and the constructor set STATUS_DELETED, which SaveToDB
' treats as a new row to insert. A property setter turns STATUS_NORMAL into STATUS_CHANGED, which
' SaveToDB writes as an update, and a load or a successful save sets STATUS_NORMAL. All database
' work goes through G_objService, which SetService fills only with a connected service; failures
' return False and append text to ErrorMessage instead of raising.
Imports ADODB


'============================================================
'TableName:WXMTUser
'中文名:WXMTUser
Public Class WXMTUser
   Inherits CalvoBex.SysBaseCargo

   ''' <summary>
   ''' Save state of this object: STATUS_DELETED means not yet in the table (insert on save),
   ''' STATUS_CHANGED means loaded then edited (update on save), STATUS_NORMAL means it matches the
   ''' row (nothing to do); SaveToDB refuses any other value, such as STATUS_MEMORY.
   ''' </summary>
   Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
   ''' <summary>
   ''' Error text for ErrorMessage; each failure appends to it and nothing in this class resets it,
   ''' so after two failed calls it holds both messages.
   ''' </summary>
   Private strErrorMsg As String

   ' -- Property Variable --------------------------------------
   Private lWXUserID As Integer       'WXUserID WXUserID
   Private strOpenID As String        'OpenID 微信编号
   Private strNickName As String        'NickName 昵称
   Private lSex As Integer       'Sex 性别
   Private strCity As String        'City 城市
   Private strCountry As String        'Country 国家
   Private strProvince As String        'Province 省份
   Private strWXLanguage As String        'WXLanguage 语言
   Private strHeadImgUrl As String        'HeadImgUrl 头像
   Private dtSubScribe_Time As Date      'SubScribe_Time 关注日期
   Private strShowName As String        'ShowName 使用姓名
   Private lUserType As Integer       'UserType 用户类型
   Private strStaffNo As String        'StaffNo 员工编号
   Private lStaffType As Integer       'StaffType 员工类型
   Private lValidFlag As Integer       'ValidFlag 正常
   Private dtMakingDate As Date      'MakingDate 录入日期
   Private strMakingPersonNo As String        'MakingPersonNo 录入人
   Private strLatestPersonNo As String        'LatestPersonNo 最新更新人
   Private strCompanyNo As String        'CompanyNo 公司编号
   Private strDepartmentNo As String        'DepartmentNo DepartmentNo
   Private dtLatestDate As Date      'LatestDate 最新更新日期
   ''' <summary>
   ''' Password column with no public property: it is only read in LoadDataFromDB, written by both
   ''' SQL builders and blanked by ClearData, so a loaded value is written back unchanged on every
   ''' save.
   ''' </summary>
   Private strUserPWD As String        'UserPWD UserPWD
   Private strEmail As String        'Email Email
   Private strMobile As String        'Mobile Mobile电话

   Public Sub New()
      ' Starts the object blank with id -1 and STATUS_DELETED, so a fresh instance is inserted by
      ' SaveToDB.
      SetDefaultNew()
   End Sub

   ' -- Property --------------------------------------
   Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
      ' When the given service reports no connection, G_objService keeps its current value and the
      ' caller learns this only from the False result.
      If objSvc.DB_IsConnect Then
         G_objService = objSvc
         Return True
      Else
         Return False
      End If
   End Function
   Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
      Get
         Return lObjStatus
      End Get
      Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
         ' Assigning the status directly bypasses ChangeObjStatus, so a caller can force an insert
         ' (STATUS_DELETED) or mark the object clean (STATUS_NORMAL) without touching any field.
         If lObjStatus <> Value Then
            lObjStatus = Value
         End If
      End Set
   End Property
   Public ReadOnly Property ErrorMessage() As String
      Get
         Return strErrorMsg
      End Get
   End Property

   '1 属性
   ' --WXUserID WXUserID--------------------------------------
   Public Property WXUserID() As Integer
      Get
         Return lWXUserID
      End Get
      Set(ByVal Value As Integer)
         ' Unlike the other setters, setting the key does not call ChangeObjStatus, so a new id
         ' alone never makes SaveToDB issue an update; it does change which row GetUpdateSQL
         ' targets and which key the load, copy and delete methods use by default.
         lWXUserID = Value
      End Set
   End Property
   ' --OpenID 微信编号--------------------------------------
   Public Property OpenID() As String
      Get
         Return strOpenID
      End Get
      Set(ByVal Value As String)
         ' Every column setter follows this pattern: it marks the object only when the value
         ' really differs, so assigning the same value again leaves a STATUS_NORMAL object clean
         ' and SaveToDB skips the update.
         If strOpenID <> Value Then
            strOpenID = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --NickName 昵称--------------------------------------
   Public Property NickName() As String
      Get
         Return strNickName
      End Get
      Set(ByVal Value As String)
         If strNickName <> Value Then
            strNickName = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --Sex 性别--------------------------------------
   Public Property Sex() As Integer
      Get
         Return lSex
      End Get
      Set(ByVal Value As Integer)
         If lSex <> Value Then
            lSex = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --City 城市--------------------------------------
   Public Property City() As String
      Get
         Return strCity
      End Get
      Set(ByVal Value As String)
         If strCity <> Value Then
            strCity = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --Country 国家--------------------------------------
   Public Property Country() As String
      Get
         Return strCountry
      End Get
      Set(ByVal Value As String)
         If strCountry <> Value Then
            strCountry = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --Province 省份--------------------------------------
   Public Property Province() As String
      Get
         Return strProvince
      End Get
      Set(ByVal Value As String)
         If strProvince <> Value Then
            strProvince = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --WXLanguage 语言--------------------------------------
   Public Property WXLanguage() As String
      Get
         Return strWXLanguage
      End Get
      Set(ByVal Value As String)
         If strWXLanguage <> Value Then
            strWXLanguage = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --HeadImgUrl 头像--------------------------------------
   Public Property HeadImgUrl() As String
      Get
         Return strHeadImgUrl
      End Get
      Set(ByVal Value As String)
         If strHeadImgUrl <> Value Then
            strHeadImgUrl = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --SubScribe_Time 关注日期--------------------------------------
   Public Property SubScribe_Time() As Date
      Get
         Return dtSubScribe_Time
      End Get
      Set(ByVal Value As Date)
         ' Dates compare by value, so setting the same moment again, including the 1900-01-01
         ' blank date, does not mark the object as changed.
         If dtSubScribe_Time <> Value Then
            dtSubScribe_Time = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --ShowName 使用姓名--------------------------------------
   Public Property ShowName() As String
      Get
         Return strShowName
      End Get
      Set(ByVal Value As String)
         If strShowName <> Value Then
            strShowName = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --UserType 用户类型--------------------------------------
   Public Property UserType() As Integer
      Get
         Return lUserType
      End Get
      Set(ByVal Value As Integer)
         If lUserType <> Value Then
            lUserType = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --StaffNo 员工编号--------------------------------------
   Public Property StaffNo() As String
      Get
         Return strStaffNo
      End Get
      Set(ByVal Value As String)
         If strStaffNo <> Value Then
            strStaffNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --StaffType 员工类型--------------------------------------
   Public Property StaffType() As Integer
      Get
         Return lStaffType
      End Get
      Set(ByVal Value As Integer)
         If lStaffType <> Value Then
            lStaffType = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --ValidFlag 正常--------------------------------------
   Public Property ValidFlag() As Integer
      Get
         Return lValidFlag
      End Get
      Set(ByVal Value As Integer)
         If lValidFlag <> Value Then
            lValidFlag = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --MakingDate 录入日期--------------------------------------
   Public Property MakingDate() As Date
      Get
         Return dtMakingDate
      End Get
      Set(ByVal Value As Date)
         If dtMakingDate <> Value Then
            dtMakingDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --MakingPersonNo 录入人--------------------------------------
   Public Property MakingPersonNo() As String
      Get
         Return strMakingPersonNo
      End Get
      Set(ByVal Value As String)
         If strMakingPersonNo <> Value Then
            strMakingPersonNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --LatestPersonNo 最新更新人--------------------------------------
   Public Property LatestPersonNo() As String
      Get
         Return strLatestPersonNo
      End Get
      Set(ByVal Value As String)
         If strLatestPersonNo <> Value Then
            strLatestPersonNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --CompanyNo 公司编号--------------------------------------
   Public Property CompanyNo() As String
      Get
         Return strCompanyNo
      End Get
      Set(ByVal Value As String)
         If strCompanyNo <> Value Then
            strCompanyNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --DepartmentNo DepartmentNo--------------------------------------
   Public Property DepartmentNo() As String
      Get
         Return strDepartmentNo
      End Get
      Set(ByVal Value As String)
         If strDepartmentNo <> Value Then
            strDepartmentNo = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --LatestDate 最新更新日期--------------------------------------
   Public Property LatestDate() As Date
      Get
         Return dtLatestDate
      End Get
      Set(ByVal Value As Date)
         If dtLatestDate <> Value Then
            dtLatestDate = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --Email Email--------------------------------------
   Public Property Email() As String
      Get
         Return strEmail
      End Get
      Set(ByVal Value As String)
         If strEmail <> Value Then
            strEmail = Value
            ChangeObjStatus()
         End If
      End Set
   End Property
   ' --Mobile Mobile电话--------------------------------------
   Public Property Mobile() As String
      Get
         Return strMobile
      End Get
      Set(ByVal Value As String)
         If strMobile <> Value Then
            strMobile = Value
            ChangeObjStatus()
         End If
      End Set
   End Property


   ' -- CURD --------------------------------------
   Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As [Boolean]
      On Error GoTo ErrorHandler

      ' A negative argument (the default -1) means reload the row of the current id; if that is
      ' also -1, as after ClearData, there is nothing to load and False comes back with no
      ' message.
      If lKey < 0 Then
         lKey = lWXUserID
      End If

      If (lKey < 0) Then
         Return False
      End If

      LoadFromDB = False
      If G_objService.DB_IsConnect Then
         ' LoadDataFromDB returns False both for a missing row and for a read error; either way
         ' the handler below clears the object, so fields read before a failure do not linger.
         If LoadDataFromDB(lKey) Then
            'Do nothing
         Else
            GoTo ErrorHandler
         End If

         ' The key is stored only after the row is read, because LoadDataFromDB fills every column
         ' except WXUserID.
         lWXUserID = lKey
         LoadFromDB = True
      Else
         strErrorMsg = "没有数据库联结!"
         GoTo ErrorHandler
      End If
      ' The status is set last so the values just loaded count as unchanged; the next setter call
      ' that differs moves it to STATUS_CHANGED.
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
      Exit Function

ErrorHandler:
      ' ClearData also sets id -1 and STATUS_DELETED, so a SaveToDB after a failed load inserts a
      ' new row instead of updating the old one.
      ClearData()
      strErrorMsg = strErrorMsg & ErrorToString()
      Return False
   End Function
   ''' <summary>
   ''' Turns this object into an unsaved copy of a row: on success the id is -1 and the status
   ''' STATUS_DELETED, so the next SaveToDB inserts a new row holding the same column values.
   ''' </summary>
   Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As [Boolean]
      If lKey < 0 Then
         lKey = lWXUserID
      End If

      If (lKey < 0) Then
         Return False
      End If

      ' When the object already holds the unedited row for that key, the reload is skipped.
      ' Example: row 42 is loaded, CopyFromDB(42) keeps the values and sets id -1, and SaveToDB
      ' then inserts them under a new id. An edited object (STATUS_CHANGED) takes the reload path
      ' instead, so its unsaved edits are replaced by the stored row.
      If lKey = lWXUserID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL Then
         ' As on the reload path, the id is dropped so the copy cannot reach the source row.
         lWXUserID = -1
         lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
         Return True
      ElseIf LoadFromDB(lKey) Then
         lWXUserID = -1
         lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
         Return True
      Else
         Return False
      End If

   End Function
   ''' <summary>
   ''' Chooses the statement from the status: insert for STATUS_DELETED, update for STATUS_CHANGED,
   ''' nothing for STATUS_NORMAL, which still returns True.
   ''' </summary>
   Public Function SaveToDB() As [Boolean]
      On Error GoTo ErrorHandler
      Dim strSQL As String

      If G_objService.DB_IsConnect Then
         Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
               strSQL = GetInsertSQL()

               ' The insert leaves WXUserID out and reads back the id the database assigned; the
               ' field takes the returned value even when it is 0 or less, so a failed insert
               ' leaves that value in place of the former id.
               lWXUserID = G_objService.DB_GetInsertID(strSQL, False)
               If lWXUserID > 0 Then
                  lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
                  ' Runs only after a successful insert, passing the service, 1005 and the new id;
                  ' updates and deletes do not call it.
                  Call modScript.SubExecScript(G_objService, 1005, lWXUserID, "", -1)
                  SaveToDB = True
                  Exit Function
               Else
                  strErrorMsg = "新增数据错误!"
                  GoTo ErrorHandler
               End If

            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
               strSQL = GetUpdateSQL()
               ' The update targets the row named by lWXUserID, and the status returns to
               ' STATUS_NORMAL only when the statement succeeds, so after a failed update the
               ' edits stay marked and a later SaveToDB tries again.
               If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                  lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL

                  SaveToDB = True
                  Exit Function
               Else
                  strErrorMsg = "更新数据错误!"
                  GoTo ErrorHandler
               End If

            Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
               SaveToDB = True
               Exit Function
            ' Any status other than the three handled above, such as STATUS_MEMORY, is refused
            ' with an error message.
            Case Else
               strErrorMsg = "当前对象状态错误!"
               GoTo ErrorHandler
         End Select
      Else
         strErrorMsg = "没有数据库联结!"
         GoTo ErrorHandler
      End If
      Exit Function

ErrorHandler:
      strErrorMsg = strErrorMsg & ErrorToString()
      Return False
   End Function
   ''' <summary>
   ''' Deletes the row for the given key, or for the current id when none is given, and then blanks
   ''' this object even when the deleted key named a different row.
   ''' </summary>
   Public Function Delete(Optional ByVal lKey As Integer = -1) As [Boolean]
      On Error GoTo ErrorHandler
      If lKey < 0 Then
         lKey = lWXUserID
      End If

      If (lKey < 0) Then
         strErrorMsg = "请输入编号!"
         Return False
      End If

      Delete = False
      If G_objService.DB_IsConnect Then
         Dim strSQL As String
         ' The key is an Integer concatenated into the text, e.g. lKey 42 gives Delete From
         ' WXMTUser Where WXUserID= 42.
         strSQL = "Delete From WXMTUser Where WXUserID= " & lKey
         If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
            Delete = True
         Else
            strErrorMsg = "删除数据错误!"
            GoTo ErrorHandler
         End If

         Delete = True
      Else
         strErrorMsg = "没有数据库联结!"
         GoTo ErrorHandler
      End If
      ' Reached only after the delete succeeded; ClearData resets the id to -1 and keeps
      ' STATUS_DELETED, so a later SaveToDB inserts a new row rather than updating the removed
      ' one.
      ClearData()

      Exit Function
ErrorHandler:
      strErrorMsg = strErrorMsg & ErrorToString()
      Return False

   End Function
   ''' <summary>
   ''' Reads the row for lKey into every field except WXUserID and the status, which LoadFromDB sets
   ''' afterwards. It returns False with no message when no row matches.
   ''' </summary>
   Private Function LoadDataFromDB(ByVal lKey As Integer) As [Boolean]
      On Error GoTo ErrorHandler
      Dim rsTemp As ADODB.Recordset
      rsTemp = G_objService.DB_ExecSelectSQL("Select * From WXMTUser Where WXUserID = " & lKey, False)
      ' EOF right after the select means no row has this key; the recordset is closed before
      ' returning False.
      If rsTemp.EOF Then
         LoadDataFromDB = False
         rsTemp.Close()
         Exit Function
      End If

      ' From here text columns pass through SB_MyTrim, integer columns through SB_MyVal and date
      ' columns through DB_MyDate, covering the same columns the SQL builders write.
      LoadDataFromDB = True
      '1 属性
      'OpenID
      strOpenID = G_objService.SB_MyTrim(rsTemp.Fields("OpenID").Value)
      'NickName
      strNickName = G_objService.SB_MyTrim(rsTemp.Fields("NickName").Value)
      'Sex
      lSex = G_objService.SB_MyVal(rsTemp.Fields("Sex").Value)
      'City
      strCity = G_objService.SB_MyTrim(rsTemp.Fields("City").Value)
      'Country
      strCountry = G_objService.SB_MyTrim(rsTemp.Fields("Country").Value)
      'Province
      strProvince = G_objService.SB_MyTrim(rsTemp.Fields("Province").Value)
      'WXLanguage
      strWXLanguage = G_objService.SB_MyTrim(rsTemp.Fields("WXLanguage").Value)
      'HeadImgUrl
      strHeadImgUrl = G_objService.SB_MyTrim(rsTemp.Fields("HeadImgUrl").Value)
      'SubScribe_Time
      dtSubScribe_Time = G_objService.DB_MyDate(rsTemp.Fields("SubScribe_Time").Value)
      'ShowName
      strShowName = G_objService.SB_MyTrim(rsTemp.Fields("ShowName").Value)
      'UserType
      lUserType = G_objService.SB_MyVal(rsTemp.Fields("UserType").Value)
      'StaffNo
      strStaffNo = G_objService.SB_MyTrim(rsTemp.Fields("StaffNo").Value)
      'StaffType
      lStaffType = G_objService.SB_MyVal(rsTemp.Fields("StaffType").Value)
      'ValidFlag
      lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)
      'MakingDate
      dtMakingDate = G_objService.DB_MyDate(rsTemp.Fields("MakingDate").Value)
      'MakingPersonNo
      strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)
      'LatestPersonNo
      strLatestPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LatestPersonNo").Value)
      'CompanyNo
      strCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("CompanyNo").Value)
      'DepartmentNo
      strDepartmentNo = G_objService.SB_MyTrim(rsTemp.Fields("DepartmentNo").Value)
      'LatestDate
      dtLatestDate = G_objService.DB_MyDate(rsTemp.Fields("LatestDate").Value)
      'UserPWD
      strUserPWD = G_objService.SB_MyTrim(rsTemp.Fields("UserPWD").Value)
      'Email
      strEmail = G_objService.SB_MyTrim(rsTemp.Fields("Email").Value)
      'Mobile
      strMobile = G_objService.SB_MyTrim(rsTemp.Fields("Mobile").Value)

      rsTemp.Close()
      Exit Function
ErrorHandler:
      ' The recordset is Nothing if the select itself failed and may already be closed, so it is
      ' closed only when it exists and its state has the open bit set.
      If Not rsTemp Is Nothing AndAlso (rsTemp.State And ObjectStateEnum.adStateOpen) <> 0 Then rsTemp.Close()
      strErrorMsg = strErrorMsg & ErrorToString()
      Return False
   End Function
   ''' <summary>
   ''' Builds one UPDATE that rewrites every column except WXUserID from the current fields. Integer
   ''' columns go in unquoted, text goes through SB_FormatSQLString inside single quotes, and dates
   ''' are quoted in the yyyy-MM-dd HH:mm:ss form.
   ''' </summary>
   Private Function GetUpdateSQL() As String
      Dim strSQL As String

      '1 属性
      strSQL = "Update WXMTUser Set "
      'OpenID
      strSQL = strSQL & "OpenID='" & G_objService.SB_FormatSQLString(strOpenID) & "',"
      'NickName
      strSQL = strSQL & "NickName='" & G_objService.SB_FormatSQLString(strNickName) & "',"
      'Sex
      strSQL = strSQL & "Sex=" & lSex & ","
      'City
      strSQL = strSQL & "City='" & G_objService.SB_FormatSQLString(strCity) & "',"
      'Country
      strSQL = strSQL & "Country='" & G_objService.SB_FormatSQLString(strCountry) & "',"
      'Province
      strSQL = strSQL & "Province='" & G_objService.SB_FormatSQLString(strProvince) & "',"
      'WXLanguage
      strSQL = strSQL & "WXLanguage='" & G_objService.SB_FormatSQLString(strWXLanguage) & "',"
      'HeadImgUrl
      strSQL = strSQL & "HeadImgUrl='" & G_objService.SB_FormatSQLString(strHeadImgUrl) & "',"
      'SubScribe_Time
      strSQL = strSQL & "SubScribe_Time='" & Format(dtSubScribe_Time, "yyyy-MM-dd HH:mm:ss") & "',"
      'ShowName
      strSQL = strSQL & "ShowName='" & G_objService.SB_FormatSQLString(strShowName) & "',"
      'UserType
      strSQL = strSQL & "UserType=" & lUserType & ","
      'StaffNo
      strSQL = strSQL & "StaffNo='" & G_objService.SB_FormatSQLString(strStaffNo) & "',"
      'StaffType
      strSQL = strSQL & "StaffType=" & lStaffType & ","
      'ValidFlag
      strSQL = strSQL & "ValidFlag=" & lValidFlag & ","
      'MakingDate
      strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
      'MakingPersonNo
      strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
      'LatestPersonNo
      strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
      'CompanyNo
      strSQL = strSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
      'LatestDate
      strSQL = strSQL & "LatestDate='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
      'UserPWD
      strSQL = strSQL & "UserPWD='" & G_objService.SB_FormatSQLString(strUserPWD) & "',"
      'Email
      strSQL = strSQL & "Email='" & G_objService.SB_FormatSQLString(strEmail) & "',"
      'Mobile
      strSQL = strSQL & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"
      'DepartmentNo
      strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"

      ' DepartmentNo is written last and is the only item without a trailing comma, so a new
      ' column must be added before it with a comma. The result looks like Update WXMTUser Set
      ' OpenID='a',NickName='b',Sex=1,...,DepartmentNo='d' Where WXUserID=42.
      strSQL = strSQL & " Where WXUserID=" & lWXUserID
      Return strSQL
   End Function
   ''' <summary>
   ''' Builds an INSERT of 23 columns, leaving WXUserID out so the database assigns it and SaveToDB
   ''' reads it back through DB_GetInsertID.
   ''' </summary>
   Private Function GetInsertSQL() As String
      Dim strSQL As String

      strSQL = "Insert Into WXMTUser ("
      strSQL = strSQL & "OpenID,"
      strSQL = strSQL & "NickName,"
      strSQL = strSQL & "Sex,"
      strSQL = strSQL & "City,"
      strSQL = strSQL & "Country,"
      strSQL = strSQL & "Province,"
      strSQL = strSQL & "WXLanguage,"
      strSQL = strSQL & "HeadImgUrl,"
      strSQL = strSQL & "SubScribe_Time,"
      strSQL = strSQL & "ShowName,"
      strSQL = strSQL & "UserType,"
      strSQL = strSQL & "StaffNo,"
      strSQL = strSQL & "StaffType,"
      strSQL = strSQL & "ValidFlag,"
      strSQL = strSQL & "MakingDate,"
      strSQL = strSQL & "MakingPersonNo,"
      strSQL = strSQL & "LatestPersonNo,"
      strSQL = strSQL & "CompanyNo,"
      strSQL = strSQL & "LatestDate,"
      strSQL = strSQL & "UserPWD,"
      strSQL = strSQL & "Email,"
      strSQL = strSQL & "Mobile,"
      strSQL = strSQL & "DepartmentNo"
      ' The column list above and the value list below must keep the same order, one value per
      ' column; they match item for item, both ending with DepartmentNo, which has no trailing
      ' comma.
      strSQL = strSQL & ") Values("
      'OpenID
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOpenID) & "',"
      'NickName
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNickName) & "',"
      'Sex
      strSQL = strSQL & lSex & ","
      'City
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
      'Country
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCountry) & "',"
      'Province
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProvince) & "',"
      'WXLanguage
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWXLanguage) & "',"
      'HeadImgUrl
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strHeadImgUrl) & "',"
      'SubScribe_Time
      strSQL = strSQL & "'" & Format(dtSubScribe_Time, "yyyy-MM-dd HH:mm:ss") & "',"
      'ShowName
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShowName) & "',"
      'UserType
      strSQL = strSQL & lUserType & ","
      'StaffNo
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStaffNo) & "',"
      'StaffType
      strSQL = strSQL & lStaffType & ","
      'ValidFlag
      strSQL = strSQL & lValidFlag & ","
      'MakingDate
      strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
      'MakingPersonNo
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
      'LatestPersonNo
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
      'CompanyNo
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"
      'LatestDate
      strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
      'UserPWD
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUserPWD) & "',"
      'Email
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEmail) & "',"
      'Mobile
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
      'DepartmentNo
      strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "'"
      ' Values follow the same quoting as GetUpdateSQL; a blank object inserts empty strings,
      ' zeros and '1900-01-01 00:00:00' for each date.
      strSQL = strSQL & ")"
      Return strSQL
   End Function


   ' -- Other Function --------------------------------------

   Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
      ' STATUS_DELETED marks the blank object as absent from the table, so SaveToDB inserts it.
      lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED

      ' Fields are assigned directly, not through the properties, so ChangeObjStatus plays no
      ' part; -1 is the no-key value that the load, copy and delete methods test for.
      lWXUserID = -1        'WXUserID WXUserID
      strOpenID = ""        'OpenID 微信编号
      strNickName = ""        'NickName 昵称
      lSex = 0              'Sex 性别
      strCity = ""        'City 城市
      strCountry = ""        'Country 国家
      strProvince = ""        'Province 省份
      strWXLanguage = ""        'WXLanguage 语言
      strHeadImgUrl = ""        'HeadImgUrl 头像
      ' The string converts implicitly to a Date; 1900-01-01 serves as the blank date and is what
      ' a blank object saves.
      dtSubScribe_Time = "1900-01-01"   'SubScribe_Time 关注日期
      strShowName = ""        'ShowName 使用姓名
      lUserType = 0              'UserType 用户类型
      strStaffNo = ""        'StaffNo 员工编号
      lStaffType = 0              'StaffType 员工类型
      lValidFlag = 0              'ValidFlag 正常
      dtMakingDate = "1900-01-01"   'MakingDate 录入日期
      strMakingPersonNo = ""        'MakingPersonNo 录入人
      strLatestPersonNo = ""        'LatestPersonNo 最新更新人
      strCompanyNo = ""        'CompanyNo 公司编号
      strDepartmentNo = ""        'DepartmentNo DepartmentNo
      strUserPWD = ""        'UserPWD UserPWD
      dtLatestDate = "1900-01-01"   'LatestDate 最新更新日期
      strEmail = ""        'Email Email
      strMobile = ""        'Mobile Mobile电话

   End Sub
   Private Sub SetDefaultNew()
      ' A new object and a cleared object start from the same blank state.
      ClearData()
   End Sub

   ''' <summary>
   ''' Only STATUS_NORMAL moves to STATUS_CHANGED. An unsaved object stays STATUS_DELETED so it is
   ''' still inserted rather than updated, and STATUS_CHANGED and STATUS_MEMORY stay as they are.
   ''' </summary>
   Private Sub ChangeObjStatus()
      Select Case lObjStatus
         Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_DELETED
         Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
         Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_NORMAL
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.STATUS_CHANGED
         Case CalvoBex.SysConst.SysObjStatusConstants.STATUS_MEMORY
            'unchange
      End Select
   End Sub


End Class
