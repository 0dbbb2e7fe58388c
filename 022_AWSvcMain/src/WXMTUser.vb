' Holds one row of the WXMTUser table in memory, keyed by WXUserID, and moves it to and from the
' database through the G_objService connection. Each column setter changes its field only when the
' new value differs, and then lets ChangeObjStatus move a Read object to Modify. The object status
' therefore records whether the row must be inserted, updated or left alone. SaveToDB chooses
' INSERT or UPDATE from that status, while LoadFromDB, CopyFromDB, Delete and ClearData set the
' status back to Read or NewCreate as they finish. SetService has to succeed before any database
' method runs. Most methods report failure by returning False and appending text to ErrorMessage.
Imports ADODB
Imports CalvoBex


''' <summary>
''' Each instance carries the columns of one WXMTUser row, an object status that drives SaveToDB,
''' and an error string that methods append to. Adding a column means changing the field list, a
''' property, ClearData, LoadDataFromDB, GetUpdateSQL and GetInsertSQL together.
''' </summary>
Public Class WXMTUser
    Inherits SysBaseCargo

#Region "Class Variant"

    ''' <summary>
    ''' Starts as NewCreate through the constructor's ClearData. It moves to Read after a load or
    ''' save, to Modify when a setter changes a Read object, and back to NewCreate on copy, delete
    ''' or clear.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants    '对象状态
    ''' <summary>
    ''' Methods append to this text rather than replacing it, and only the ErrorMessage setter
    ''' resets it here. Messages from several failed calls therefore pile up until a caller clears
    ''' them.
    ''' </summary>
    Private strErrorMsg As String           '错误信息

    ''' <summary>
    ''' Row key. The value -1 marks an object with no database row yet; ClearData and CopyFromDB set
    ''' it, and every key-taking method treats a negative value as missing.
    ''' </summary>
    Private lWXUserID As Integer
    Private strOpenID As String
    Private strNickName As String
    Private lSex As Integer
    Private strCity As String
    Private strCountry As String
    Private strProvince As String
    Private strWXLanguage As String
    Private strHeadImgUrl As String
    ''' <summary>
    ''' Dates start at the default assigned in ClearData rather than being empty. GetInsertSQL and
    ''' GetUpdateSQL write that default when nothing else was set.
    ''' </summary>
    Private dtSubScribe_Time As DateTime
    Private strShowName As String
    Private lUserType As Integer
    Private strStaffNo As String
    Private lStaffType As Integer
    Private lValidFlag As Integer
    Private dtMakingDate As DateTime
    Private strMakingPersonNo As String
    Private strLatestPersonNo As String
    Private strCompanyNo As String
    Private strDepartmentNo As String
    Private dtLatestDate As DateTime
    Private strUserPWD As String
    Private strEmail As String
    Private strMobile As String
    Private strIDCode As String
    Private strCarCode As String
    Private lCarType As Integer
    Private lSysType As Integer
    Private lTMSStatus As Integer
    Private lFMSStatus As Integer
    Private lWMSStatus As Integer

#End Region

#Region "New and setfunction"

    Public Sub New()
        MyBase.New()

        ' Resets every field and sets the status to NewCreate, so a new object saved without
        ' loading becomes an insert.
        Call Me.SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Must succeed before LoadFromDB, SaveToDB, Delete or the SQL builders are used, because all
    ''' of them call G_objService. If the given service is not connected, the call returns False and
    ''' leaves the previously assigned service in place.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then      '数据库已联结
            G_objService = objSvc       '给本模组变量赋值
            SetService = True
        Else                            '未联结数据库
            SetService = False
        End If
    End Function

#End Region

#Region "Class Property"

    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Writes the status directly without going through ChangeObjStatus, so a caller can
            ' force an insert, an update or a no-op on the next SaveToDB.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '类的出错信息
    Public Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
        Set(ByVal Value As String)
            ' Assigning here is the only way the accumulated error text is cleared.
            strErrorMsg = Value
        End Set
    End Property
    ''' <summary>
    ''' Unlike the column properties below, setting the key does not call ChangeObjStatus. It
    ''' changes which row GetUpdateSQL and Delete target without marking the object modified.
    ''' </summary>
    Public Property WXUserID() As Integer
        Get
            wXUserID = lWXUserID
        End Get
        Set(ByVal Value As Integer)
            lWXUserID = Value
        End Set
    End Property
    Public Property OpenID() As String
        Get
            OpenID = strOpenID
        End Get
        Set(ByVal Value As String)
            ' Every setter below follows this pattern: an unchanged value does nothing. Assigning
            ' a loaded value back therefore keeps a Read object in Read, and SaveToDB stays a
            ' no-op.
            If strOpenID <> Value Then
                strOpenID = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property NickName() As String
        Get
            NickName = strNickName
        End Get
        Set(ByVal Value As String)
            If strNickName <> Value Then
                strNickName = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Sex() As Integer
        Get
            Sex = lSex
        End Get
        Set(ByVal Value As Integer)
            If lSex <> Value Then
                lSex = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property City() As String
        Get
            city = strCity
        End Get
        Set(ByVal Value As String)
            If strCity <> Value Then
                strCity = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Country() As String
        Get
            Country = strCountry
        End Get
        Set(ByVal Value As String)
            If strCountry <> Value Then
                strCountry = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Province() As String
        Get
            Province = strProvince
        End Get
        Set(ByVal Value As String)
            If strProvince <> Value Then
                strProvince = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WXLanguage() As String
        Get
            wXLanguage = strWXLanguage
        End Get
        Set(ByVal Value As String)
            If strWXLanguage <> Value Then
                strWXLanguage = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HeadImgUrl() As String
        Get
            HeadImgUrl = strHeadImgUrl
        End Get
        Set(ByVal Value As String)
            If strHeadImgUrl <> Value Then
                strHeadImgUrl = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SubScribe_Time() As DateTime
        Get
            SubScribe_Time = dtSubScribe_Time
        End Get
        Set(ByVal Value As DateTime)
            ' Dates are compared by value, so re-assigning an equal date does not mark the object
            ' modified.
            If dtSubScribe_Time <> Value Then
                dtSubScribe_Time = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ShowName() As String
        Get
            showName = strShowName
        End Get
        Set(ByVal Value As String)
            If strShowName <> Value Then
                strShowName = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UserType() As Integer
        Get
            UserType = lUserType
        End Get
        Set(ByVal Value As Integer)
            If lUserType <> Value Then
                lUserType = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StaffNo() As String
        Get
            staffNo = strStaffNo
        End Get
        Set(ByVal Value As String)
            If strStaffNo <> Value Then
                strStaffNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StaffType() As Integer
        Get
            StaffType = lStaffType
        End Get
        Set(ByVal Value As Integer)
            If lStaffType <> Value Then
                lStaffType = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                Call Me.ChangeObjStatus()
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
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            makingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            latestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CompanyNo() As String
        Get
            companyNo = strCompanyNo
        End Get
        Set(ByVal Value As String)
            If strCompanyNo <> Value Then
                strCompanyNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            departmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestDate() As DateTime
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As DateTime)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UserPWD() As String
        Get
            userPWD = strUserPWD
        End Get
        Set(ByVal Value As String)
            If strUserPWD <> Value Then
                strUserPWD = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Email() As String
        Get
            Email = strEmail
        End Get
        Set(ByVal Value As String)
            If strEmail <> Value Then
                strEmail = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Mobile() As String
        Get
            mobile = strMobile
        End Get
        Set(ByVal Value As String)
            If strMobile <> Value Then
                strMobile = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property IDCode() As String
        Get
            IDCode = strIDCode
        End Get
        Set(ByVal Value As String)
            If strIDCode <> Value Then
                strIDCode = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarCode() As String
        Get
            carCode = strCarCode
        End Get
        Set(ByVal Value As String)
            If strCarCode <> Value Then
                strCarCode = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CarType() As Integer
        Get
            CarType = lCarType
        End Get
        Set(ByVal Value As Integer)
            If lCarType <> Value Then
                lCarType = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SysType() As Integer
        Get
            sysType = lSysType
        End Get
        Set(ByVal Value As Integer)
            If lSysType <> Value Then
                lSysType = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TMSStatus() As Integer
        Get
            TMSStatus = lTMSStatus
        End Get
        Set(ByVal Value As Integer)
            If lTMSStatus <> Value Then
                lTMSStatus = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FMSStatus() As Integer
        Get
            fMSStatus = lFMSStatus
        End Get
        Set(ByVal Value As Integer)
            If lFMSStatus <> Value Then
                lFMSStatus = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSStatus() As Integer
        Get
            wMSStatus = lWMSStatus
        End Get
        Set(ByVal Value As Integer)
            If lWMSStatus <> Value Then
                lWMSStatus = Value
                Call Me.ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "Public Function"


    ''' <summary>
    ''' 从数据库中调入指定用户与微信建立的关系
    ''' </summary>
    ''' <param name="lKey">微信用户与本WebSaleB2BMS用户关系的编号</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' AppEngine-01309
    ''' </remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Set True only after LoadDataFromDB succeeds; every other path jumps to ErrExit.
        Dim bolFindObj As Boolean
        '----------------------------------------------
        '   Load Data from DB
        '       in : Key
        '----------------------------------------------

        On Error GoTo ErrExit

        ' The default -1 means reload the key the object already holds. If that key is also
        ' negative, as for a never-saved object, the method returns False without setting any
        ' error text.
        If lKey < 0 Then lKey = lWXUserID

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bolFindObj = False
        ' Without a connection no query runs, and the object is cleared at ErrExit like any other
        ' failure.
        If G_objService.DB_IsConnect Then       '数据库已联结
            If LoadDataFromDB(lKey) Then                '调入数据成功
                ' The key is written again here even though LoadDataFromDB has already read it
                ' from the row.
                lWXUserID = lKey
                bolFindObj = True
            Else                                    '调入数据失败
                GoTo ErrExit
            End If
        Else                                    '未联结数据库
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If

        ' Marks the freshly loaded fields as matching the database, so SaveToDB does nothing until
        ' a setter changes a value.
        lObjStatus = SysConst.SysObjStatusConstants.Read    '对象状态 = 属性
        LoadFromDB = bolFindObj
        Exit Function

ErrExit:
        ' A failed load wipes the object. Fields return to defaults, the key becomes -1 and the
        ' status NewCreate, so unsaved edits are lost and a following SaveToDB would insert.
        Call ClearData()
        ' Adds the description of the current runtime error, if any, after whatever message was
        ' set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' 从数据库中调入指定微信用户与微信建立的关系
    ''' </summary>
    ''' <param name="strOpenID">用户OpenID</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' AppEngine-01310
    ''' </remarks>
    Public Function LoadFromDB(ByVal strOpenID As String) As Boolean
        '----------------------------------------------
        '   Load Data from DB
        '       in : 
        '----------------------------------------------
        Dim Rec As ADODB.Recordset
        Dim lKey As Integer

        ' Looks up only the key by OpenID and then reuses the key-based overload, so field mapping
        ' and status handling stay in one place. The OpenID goes through SB_FormatSQLString before
        ' being placed inside the quoted literal. If several rows share an OpenID, the first row
        ' returned is used.
        Rec = G_objService.DB_ExecSelectSQL("Select WXUserID from WXMTUser Where OpenID='" & G_objService.SB_FormatSQLString(strOpenID) & "'")
        If Not Rec.EOF Then
            ' The Boolean result is stored in an Integer: True becomes -1 and False becomes 0.
            ' Return converts it back, so -1 returns True and 0 returns False.
            lKey = LoadFromDB(Rec.Fields("WXUserID").Value())
        Else
            strErrorMsg = "未找到对应的微信用户!"
            ' When no row is found, the current fields stay untouched, unlike a failed key-based
            ' load, which clears them.
            Return False
        End If


        Return lKey
    End Function

    ''' <summary>
    ''' 复制一个微信用户与本WebSaleB2BMS用户关系的信息
    ''' </summary>
    ''' <param name="lKey">微信用户与本WebSaleB2BMS用户关系的编号</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' AppEngine-01311
    ''' </remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '----------------------------------------------
        '   Copy from DB
        '       in : Key
        '----------------------------------------------
        If lKey < 0 Then lKey = lWXUserID

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lWXUserID And lObjStatus = SysConst.SysObjStatusConstants.Read Then
            ' Dropping the key and setting NewCreate turns the loaded values into a template. The
            ' next SaveToDB inserts them as a new row and receives a new WXUserID.
            lWXUserID = -1
            lObjStatus = SysConst.SysObjStatusConstants.NewCreate     '设置对象状态

            CopyFromDB = True
        ElseIf LoadFromDB(lKey) Then
            lWXUserID = -1
            '设置对象状态
            lObjStatus = SysConst.SysObjStatusConstants.NewCreate
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' 保存一个微信用户与本WebSaleB2BMS用户关系的信息到数据库
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' AppEngine-01312
    ''' </remarks>
    Public Function SaveToDB() As Boolean
        '----------------------------------------------
        '   Save Data to DB
        '   归属于新/写入/读后的写
        '----------------------------------------------
        Dim strSQL As String

        On Error GoTo ErrExit

        ' Without a connection, no SQL is built and the status is left unchanged.
        If G_objService.DB_IsConnect Then       '数据库已联结
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.NewCreate        '处理对象新增
                    ' GetInsertSQL leaves out WXUserID, so the database supplies the key and
                    ' DB_GetInsertID hands it back.
                    strSQL = GetInsertSQL()                             '取插入语句

                    lWXUserID = G_objService.DB_GetInsertID(strSQL)  '执行语句

                    ' A returned key of zero or below counts as failure. The object keeps that
                    ' value as its key and stays NewCreate, so a retry builds the insert again.
                    If lWXUserID > 0 Then                   '数据更新成功
                        lObjStatus = SysConst.SysObjStatusConstants.Read '设置对象状态
                        SaveToDB = True
                    Else                                    '数据更新失败
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrExit
                    End If

                Case SysConst.SysObjStatusConstants.Modify   '更新对象
                    ' The update rewrites every column, not only the changed ones, for the row
                    ' matching the current WXUserID.
                    strSQL = GetUpdateSQL()                     '取更新语句
                    If G_objService.DB_ExecUpdateSQL(strSQL) Then     '更新数据成功
                        lObjStatus = SysConst.SysObjStatusConstants.Read '设置对象状态
                        SaveToDB = True
                    Else                                    '更新数据失败
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrExit
                    End If

                ' A loaded object with no changes needs no statement and still counts as success.
                Case SysConst.SysObjStatusConstants.Read     '没作用的更新
                    SaveToDB = True

                ' Any other status, ReadCopy included, is rejected without touching the database.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrExit

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If

        Exit Function

ErrExit:
        ' Unlike a failed load, a failed save keeps the fields and status, so the caller can
        ' correct values and call SaveToDB again.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '----------------------------------------------
        '   Delete Data from DB
        '       in : Key
        '----------------------------------------------
        Dim strSQL As String

        On Error GoTo ErrExit

        ' The default -1 falls back to the object's own key, as in LoadFromDB. A negative result
        ' stops with a message before any SQL is run.
        If lKey < 0 Then lKey = lWXUserID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then       '数据库已联结
            ' The key is an Integer, so it is appended without quoting.
            strSQL = "Delete From WXMTUser Where WXUserID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL) Then   '删除数据成功
                ' ClearData below sets NewCreate again and wipes all fields. This happens even
                ' when an explicit key for a different row was deleted, so a successful delete
                ' always empties this object.
                lObjStatus = SysConst.SysObjStatusConstants.NewCreate    '设置对象状态
                Delete = True
            Else                                    '删除数据失败
                strErrorMsg = "删除数据错误!"
                GoTo ErrExit
            End If
            Delete = True
        Else                                    '未联结数据库
            strErrorMsg = "没有数据库联结!"
            GoTo ErrExit
        End If

        '清空对象
        Call ClearData()
        Exit Function

ErrExit:
        ' A failed delete keeps the fields, key and status as they were.
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '----------------------------------------------
        '   Load Data from DB
        '       in : Key
        '----------------------------------------------
        Dim strSQL As String
        Dim Rec As ADODB.Recordset

        On Error GoTo ErrExit

        ' Columns are read by name below, so column order in the table does not matter. Every
        ' named column must exist, though, or the field access raises an error that is handled at
        ' ErrExit.
        strSQL = "Select * From WXMTUser Where WXUserID = " & lKey  '给SQL查询语句赋值
        Rec = G_objService.DB_ExecSelectSQL(strSQL)         '执行SQL查询语句

        ' With no row, the recordset is closed and False is returned without touching the fields
        ' or the error text. The caller, LoadFromDB, then clears the object.
        If Rec.EOF Then    '查无资料
            LoadDataFromDB = False
            Rec.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Integer columns go through SB_MyVal, text columns through SB_MyTrim and date columns
        ' through DB_MyDate before being stored. The object status is not set here; LoadFromDB
        ' sets it.
        lWXUserID = G_objService.SB_MyVal(Rec.Fields("WXUserID").Value)
        strOpenID = G_objService.SB_MyTrim(Rec.Fields("OpenID").Value)
        strNickName = G_objService.SB_MyTrim(Rec.Fields("NickName").Value)
        lSex = G_objService.SB_MyVal(Rec.Fields("Sex").Value)
        strCity = G_objService.SB_MyTrim(Rec.Fields("City").Value)
        strCountry = G_objService.SB_MyTrim(Rec.Fields("Country").Value)
        strProvince = G_objService.SB_MyTrim(Rec.Fields("Province").Value)
        strWXLanguage = G_objService.SB_MyTrim(Rec.Fields("WXLanguage").Value)
        strHeadImgUrl = G_objService.SB_MyTrim(Rec.Fields("HeadImgUrl").Value)
        dtSubScribe_Time = G_objService.DB_MyDate(Rec.Fields("SubScribe_Time").Value)
        strShowName = G_objService.SB_MyTrim(Rec.Fields("ShowName").Value)
        lUserType = G_objService.SB_MyVal(Rec.Fields("UserType").Value)
        strStaffNo = G_objService.SB_MyTrim(Rec.Fields("StaffNo").Value)
        lStaffType = G_objService.SB_MyVal(Rec.Fields("StaffType").Value)
        lValidFlag = G_objService.SB_MyVal(Rec.Fields("ValidFlag").Value)
        dtMakingDate = G_objService.DB_MyDate(Rec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(Rec.Fields("MakingPersonNo").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(Rec.Fields("LatestPersonNo").Value)
        strCompanyNo = G_objService.SB_MyTrim(Rec.Fields("CompanyNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(Rec.Fields("DepartmentNo").Value)
        dtLatestDate = G_objService.DB_MyDate(Rec.Fields("LatestDate").Value)
        strUserPWD = G_objService.SB_MyTrim(Rec.Fields("UserPWD").Value)
        strEmail = G_objService.SB_MyTrim(Rec.Fields("Email").Value)
        strMobile = G_objService.SB_MyTrim(Rec.Fields("Mobile").Value)
        strIDCode = G_objService.SB_MyTrim(Rec.Fields("IDCode").Value)
        strCarCode = G_objService.SB_MyTrim(Rec.Fields("CarCode").Value)
        lCarType = G_objService.SB_MyVal(Rec.Fields("CarType").Value)
        lSysType = G_objService.SB_MyVal(Rec.Fields("SysType").Value)
        lTMSStatus = G_objService.SB_MyVal(Rec.Fields("TMSStatus").Value)
        lFMSStatus = G_objService.SB_MyVal(Rec.Fields("FMSStatus").Value)
        lWMSStatus = G_objService.SB_MyVal(Rec.Fields("WMSStatus").Value)
        ' Closed on the success path too, before the True set above is returned.
        Rec.Close()

        Exit Function

ErrExit:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' Closes the recordset only if it exists and is still open, because the error may occur
        ' before or after Rec.Close.
        If Not Rec Is Nothing AndAlso Rec.State <> ADODB.ObjectStateEnum.adStateClosed Then Rec.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds the statement without running it. SaveToDB runs it for Modify objects, and being
    ''' Friend it can also be called from elsewhere in the assembly.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        '----------------------------------------------
        '   Update SQL
        '       in : 
        '       out : GetUpdateSQL
        '----------------------------------------------
        Dim strSQL As String

        ' Every column except the key is written. Text goes through SB_FormatSQLString inside
        ' single quotes, integers are appended bare, and dates are formatted as yyyy-MM-dd
        ' HH:mm:ss inside quotes.
        strSQL = "Update WXMTUser Set "
        strSQL = strSQL & "OpenID='" & G_objService.SB_FormatSQLString(Me.strOpenID) & "',"
        strSQL = strSQL & "NickName='" & G_objService.SB_FormatSQLString(Me.strNickName) & "',"
        strSQL = strSQL & "Sex=" & Me.lSex & ","
        strSQL = strSQL & "City='" & G_objService.SB_FormatSQLString(Me.strCity) & "',"
        strSQL = strSQL & "Country='" & G_objService.SB_FormatSQLString(Me.strCountry) & "',"
        strSQL = strSQL & "Province='" & G_objService.SB_FormatSQLString(Me.strProvince) & "',"
        strSQL = strSQL & "WXLanguage='" & G_objService.SB_FormatSQLString(Me.strWXLanguage) & "',"
        strSQL = strSQL & "HeadImgUrl='" & G_objService.SB_FormatSQLString(Me.strHeadImgUrl) & "',"
        strSQL = strSQL & "SubScribe_Time='" & Format(Me.dtSubScribe_Time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ShowName='" & G_objService.SB_FormatSQLString(Me.strShowName) & "',"
        strSQL = strSQL & "UserType=" & Me.lUserType & ","
        strSQL = strSQL & "StaffNo='" & G_objService.SB_FormatSQLString(Me.strStaffNo) & "',"
        strSQL = strSQL & "StaffType=" & Me.lStaffType & ","
        strSQL = strSQL & "ValidFlag=" & Me.lValidFlag & ","
        strSQL = strSQL & "MakingDate='" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.SB_FormatSQLString(Me.strLatestPersonNo) & "',"
        strSQL = strSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(Me.strCompanyNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQL = strSQL & "LatestDate='" & Format(Me.dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UserPWD='" & G_objService.SB_FormatSQLString(Me.strUserPWD) & "',"
        strSQL = strSQL & "Email='" & G_objService.SB_FormatSQLString(Me.strEmail) & "',"
        strSQL = strSQL & "Mobile='" & G_objService.SB_FormatSQLString(Me.strMobile) & "',"
        strSQL = strSQL & "IDCode='" & G_objService.SB_FormatSQLString(Me.strIDCode) & "',"
        strSQL = strSQL & "CarCode='" & G_objService.SB_FormatSQLString(Me.strCarCode) & "',"
        strSQL = strSQL & "CarType=" & Me.lCarType & ","
        strSQL = strSQL & "SysType=" & Me.lSysType & ","
        strSQL = strSQL & "TMSStatus=" & Me.lTMSStatus & ","
        strSQL = strSQL & "FMSStatus=" & Me.lFMSStatus & ","
        ' The last SET item has no trailing comma, so a column added after it must add one here.
        strSQL = strSQL & "WMSStatus=" & Me.lWMSStatus & ""
        ' The WHERE clause uses the key held in memory; an object still at -1 produces a statement
        ' targeting WXUserID=-1.
        strSQL = strSQL & " Where WXUserID=" & Me.lWXUserID

        GetUpdateSQL = strSQL
    End Function

    Friend Function GetInsertSQL() As String
        '----------------------------------------------
        '   Insert SQL
        '       in : 
        '       out : GetInsertSQL
        '----------------------------------------------
        Dim strSQL As String

        ' The column list and the VALUES list are built in the same order and must stay aligned.
        ' The key is left out because SaveToDB reads it back from DB_GetInsertID.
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
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "UserPWD,"
        strSQL = strSQL & "Email,"
        strSQL = strSQL & "Mobile,"
        strSQL = strSQL & "IDCode,"
        strSQL = strSQL & "CarCode,"
        strSQL = strSQL & "CarType,"
        strSQL = strSQL & "SysType,"
        strSQL = strSQL & "TMSStatus,"
        strSQL = strSQL & "FMSStatus,"
        ' No comma follows the last column, and none follows the last value below.
        strSQL = strSQL & "WMSStatus"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strOpenID) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strNickName) & "',"
        strSQL = strSQL & Me.lSex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCity) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCountry) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strProvince) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strWXLanguage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strHeadImgUrl) & "',"
        ' Dates use the same quoted yyyy-MM-dd HH:mm:ss format as GetUpdateSQL, so both statements
        ' store identical text for the same value.
        strSQL = strSQL & "'" & Format(Me.dtSubScribe_Time, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strShowName) & "',"
        strSQL = strSQL & Me.lUserType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strStaffNo) & "',"
        strSQL = strSQL & Me.lStaffType & ","
        strSQL = strSQL & Me.lValidFlag & ","
        strSQL = strSQL & "'" & Format(Me.dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strLatestPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCompanyNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strDepartmentNo) & "',"
        strSQL = strSQL & "'" & Format(Me.dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strUserPWD) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strMobile) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strIDCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(Me.strCarCode) & "',"
        strSQL = strSQL & Me.lCarType & ","
        strSQL = strSQL & Me.lSysType & ","
        strSQL = strSQL & Me.lTMSStatus & ","
        strSQL = strSQL & Me.lFMSStatus & ","
        strSQL = strSQL & Me.lWMSStatus & ""
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets every field to its empty default and the status to NewCreate. The key becomes -1, so
    ''' later saves insert rather than update. The error text is not touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        lObjStatus = SysConst.SysObjStatusConstants.NewCreate '设置对象状态

        lWXUserID = -1
        strOpenID = ""
        strNickName = ""
        lSex = 0
        strCity = ""
        strCountry = ""
        strProvince = ""
        strWXLanguage = ""
        strHeadImgUrl = ""
        ' The text literal is converted to DateTime on assignment, and all three date fields share
        ' this default.
        dtSubScribe_Time = "1900-01-01"
        strShowName = ""
        lUserType = 0
        strStaffNo = ""
        lStaffType = 0
        lValidFlag = 0
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        strLatestPersonNo = ""
        strCompanyNo = ""
        strDepartmentNo = ""
        dtLatestDate = "1900-01-01"
        strUserPWD = ""
        strEmail = ""
        strMobile = ""
        strIDCode = ""
        strCarCode = ""
        lCarType = 0
        lSysType = 0
        lTMSStatus = 0
        lFMSStatus = 0
        lWMSStatus = 0
    End Sub

    Private Sub SetDefaultNew()

        ' Construction leaves the object in exactly the cleared state.
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every column setter after a real change. Only Read moves to Modify; NewCreate
    ''' stays NewCreate, so a new object still inserts, while Modify and ReadCopy are left as they
    ''' are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '----------------------------------------------
        '   Change Obj Status
        '----------------------------------------------

        Select Case lObjStatus
            ' The empty cases keep these states unchanged.
            Case SysConst.SysObjStatusConstants.NewCreate
            Case SysConst.SysObjStatusConstants.Modify
            Case SysConst.SysObjStatusConstants.Read
                lObjStatus = SysConst.SysObjStatusConstants.Modify
            Case SysConst.SysObjStatusConstants.ReadCopy
        End Select
    End Sub

#End Region

End Class
