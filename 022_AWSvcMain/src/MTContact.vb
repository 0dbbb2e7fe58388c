' Maps one row of the MTContact table, keyed by ContactNo, onto an in-memory object that can be
' loaded, edited through properties, saved and deleted through the shared G_objService database
' service. A status field drives the lifecycle. The constructor and ClearData put the object in
' M_New, a successful load puts it in M_Normal, and a real property change moves M_Normal to
' M_Change. SaveToDB then issues an INSERT for M_New, an UPDATE for M_Change, and does no database
' work for M_Normal. SQL text is built by concatenation, with string values passed through
' SB_FormatSQLString and dates written as formatted text. Failures return False and add a
' description to the ErrorMessage text.
Imports ADODB
Imports CalvoBex.SysConst

''' <summary>
''' Every database method goes through G_objService, which SetService can replace. The constructor
''' leaves the object empty and in M_New.
''' </summary>
Public Class MTContact
    Inherits SysBaseCargo

#Region "定义变量"

#Region "基本信息"
    ' // 当前对象状态
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text for failed calls. Error paths append to it, or overwrite it for a few argument
    ''' checks, and no method in this class clears it. After several failures it can therefore hold
    ''' text from each of them, so read it right after a call returns False.
    ''' </summary>
    Private strErrorMsg   As String 

    ''' <summary>
    ''' Primary key. LoadDataFromDB never reads the ContactNo column. The key is filled only by
    ''' LoadFromDB from the requested key, by SaveToDB's auto-numbering, or by the ContactNo setter,
    ''' and ClearData empties it.
    ''' </summary>
    Private strContactNo As String
    Private strContactNameC As String
    Private strContactNameE As String
    Private strRemberCode As String
    ''' <summary>
    ''' Int32 fields use -1 as their value after ClearData. If the caller never assigns them,
    ''' GetInsertSQL writes that -1 to the database unchanged.
    ''' </summary>
    Private lValidFlag As Int32
    Private lDeleteFlag As Int32
    Private strNote As String
    Private lSubLevel As Int32
    Private lContactType As Int32
    Private strFatherNo As String
    Private strObjectNo As String
    Private strEMail As String
    Private strMobile As String
    Private lSexType As Int32
    Private strCaller As String
    ''' <summary>
    ''' Date fields hold 1900-01-01 after ClearData, so an unset date is stored as '1900-01-01
    ''' 00:00:00' rather than as NULL.
    ''' </summary>
    Private dtBirthDay As Date
    Private strICQ As String
    Private strHomePage As String
    Private strCountryCode As String
    Private strZoneCode As String
    Private strFaxCode1 As String
    Private strFaxCode2 As String
    Private strHomeTel As String
    Private strWorkTel1 As String
    Private strWorkTel1Branch As String
    Private strWorkTel2 As String
    Private strWorkTel2Branch As String
    Private strZipCode As String
    Private strAddress As String
    Private strPosition As String
    Private strDepartment As String
    Private strStandarCode As String
    Private dtNetPointToETD As Date
    ''' <summary>
    ''' Decimal counters are 0 after ClearData and are written unquoted into the SQL.
    ''' </summary>
    Private cNetPointCount As Decimal
    Private cNetPointLeave As Decimal
    ''' <summary>
    ''' If this is still empty when an M_New object is saved, SaveToDB fills it from
    ''' G_objService.LG_GetParaStr(106) before the insert, and the filled value stays in the object.
    ''' </summary>
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private strMakingPersonNo As String
    Private dtMakingDate As Date
    Private lInnerContactType As Int32
    Private strInnerEmployeeNo As String
    Private lBusinessType As Int32
    Private lRoleType As Int32

#End Region

#End Region

#Region "扩充属性"
    ' // 初始化对象
    Public Sub New()
        ' Base construction runs first, then SetDefaultNew calls ClearData. Every field then holds
        ' its reset value and the status is M_New, so a fresh object is saved with an INSERT.
        MyBase.New
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when DB_IsConnect reports a connection. On False the G_objService
    ''' already held stays in place, so a caller that ignores the result keeps using the old
    ''' service.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ' // 对象状态
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Assigns the status directly without going through ChangeObjStatus, so callers can
            ' force any state. For example, M_Change makes SaveToDB issue an UPDATE, while
            ' M_Normal makes it skip the database.
            If Me.lObjStatus <> Value Then
                Me.lObjStatus = Value
            End If
        End Set
    End Property
    
    ' // 错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

#End Region

#Region "MTContact属性"
    ''' <summary>
    ''' Unlike the other setters, this one neither compares nor calls ChangeObjStatus. On a loaded
    ''' M_Normal object, changing only the key leaves SaveToDB doing nothing. If another field also
    ''' changes, the UPDATE's Where clause uses the new key and so targets the row with that key,
    ''' not the loaded one.
    ''' </summary>
    Public Property ContactNo() As String
        Get
            Return strContactNo
        End Get
        Set(ByVal Value As String)
            Me.strContactNo = Value
        End Set
    End Property

    Public Property ContactNameC() As String
        Get
            Return strContactNameC
        End Get
        Set(ByVal Value As String)
            ' Every setter from here on follows this pattern: the value is stored only when it
            ' differs, and only then does ChangeObjStatus run. Re-assigning the loaded value
            ' therefore leaves an M_Normal object untouched, and SaveToDB skips the database. VB
            ' string comparison treats Nothing and "" as equal, so assigning Nothing over an empty
            ' string does not count as a change.
            If Me.strContactNameC <> Value Then
                Me.strContactNameC = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactNameE() As String
        Get
            Return strContactNameE
        End Get
        Set(ByVal Value As String)
            If Me.strContactNameE <> Value Then
                Me.strContactNameE = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If Me.strRemberCode <> Value Then
                Me.strRemberCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: after LoadFromDB reads a row with ValidFlag 1, setting ValidFlag = 1 keeps
    ''' M_Normal. Setting 0 moves the status to M_Change, and the next SaveToDB sends the full
    ''' UPDATE.
    ''' </summary>
    Public Property ValidFlag() As Int32
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Int32)
            If Me.lValidFlag <> Value Then
                Me.lValidFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Int32
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Int32)
            If Me.lDeleteFlag <> Value Then
                Me.lDeleteFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal Value As String)
            If Me.strNote <> Value Then
                Me.strNote = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Int32
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Int32)
            If Me.lSubLevel <> Value Then
                Me.lSubLevel = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContactType() As Int32
        Get
            Return lContactType
        End Get
        Set(ByVal Value As Int32)
            If Me.lContactType <> Value Then
                Me.lContactType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If Me.strFatherNo <> Value Then
                Me.strFatherNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectNo() As String
        Get
            Return strObjectNo
        End Get
        Set(ByVal Value As String)
            If Me.strObjectNo <> Value Then
                Me.strObjectNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail() As String
        Get
            Return strEMail
        End Get
        Set(ByVal Value As String)
            If Me.strEMail <> Value Then
                Me.strEMail = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Mobile() As String
        Get
            Return strMobile
        End Get
        Set(ByVal Value As String)
            If Me.strMobile <> Value Then
                Me.strMobile = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SexType() As Int32
        Get
            Return lSexType
        End Get
        Set(ByVal Value As Int32)
            If Me.lSexType <> Value Then
                Me.lSexType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Caller() As String
        Get
            Return strCaller
        End Get
        Set(ByVal Value As String)
            If Me.strCaller <> Value Then
                Me.strCaller = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date comparison includes the time of day, so assigning the same day with a different time
    ''' counts as a change.
    ''' </summary>
    Public Property BirthDay() As Date
        Get
            Return dtBirthDay
        End Get
        Set(ByVal Value As Date)
            If Me.dtBirthDay <> Value Then
                Me.dtBirthDay = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ICQ() As String
        Get
            Return strICQ
        End Get
        Set(ByVal Value As String)
            If Me.strICQ <> Value Then
                Me.strICQ = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HomePage() As String
        Get
            Return strHomePage
        End Get
        Set(ByVal Value As String)
            If Me.strHomePage <> Value Then
                Me.strHomePage = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CountryCode() As String
        Get
            Return strCountryCode
        End Get
        Set(ByVal Value As String)
            If Me.strCountryCode <> Value Then
                Me.strCountryCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ZoneCode() As String
        Get
            Return strZoneCode
        End Get
        Set(ByVal Value As String)
            If Me.strZoneCode <> Value Then
                Me.strZoneCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FaxCode1() As String
        Get
            Return strFaxCode1
        End Get
        Set(ByVal Value As String)
            If Me.strFaxCode1 <> Value Then
                Me.strFaxCode1 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FaxCode2() As String
        Get
            Return strFaxCode2
        End Get
        Set(ByVal Value As String)
            If Me.strFaxCode2 <> Value Then
                Me.strFaxCode2 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HomeTel() As String
        Get
            Return strHomeTel
        End Get
        Set(ByVal Value As String)
            If Me.strHomeTel <> Value Then
                Me.strHomeTel = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel1() As String
        Get
            Return strWorkTel1
        End Get
        Set(ByVal Value As String)
            If Me.strWorkTel1 <> Value Then
                Me.strWorkTel1 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel1Branch() As String
        Get
            Return strWorkTel1Branch
        End Get
        Set(ByVal Value As String)
            If Me.strWorkTel1Branch <> Value Then
                Me.strWorkTel1Branch = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel2() As String
        Get
            Return strWorkTel2
        End Get
        Set(ByVal Value As String)
            If Me.strWorkTel2 <> Value Then
                Me.strWorkTel2 = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WorkTel2Branch() As String
        Get
            Return strWorkTel2Branch
        End Get
        Set(ByVal Value As String)
            If Me.strWorkTel2Branch <> Value Then
                Me.strWorkTel2Branch = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            Return strZipCode
        End Get
        Set(ByVal Value As String)
            If Me.strZipCode <> Value Then
                Me.strZipCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal Value As String)
            If Me.strAddress <> Value Then
                Me.strAddress = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Position() As String
        Get
            Return strPosition
        End Get
        Set(ByVal Value As String)
            If Me.strPosition <> Value Then
                Me.strPosition = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Department() As String
        Get
            Return strDepartment
        End Get
        Set(ByVal Value As String)
            If Me.strDepartment <> Value Then
                Me.strDepartment = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If Me.strStandarCode <> Value Then
                Me.strStandarCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetPointToETD() As Date
        Get
            Return dtNetPointToETD
        End Get
        Set(ByVal Value As Date)
            If Me.dtNetPointToETD <> Value Then
                Me.dtNetPointToETD = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal comparison is by value, so 1.0 and 1.00 are equal and do not mark the object
    ''' changed.
    ''' </summary>
    Public Property NetPointCount() As Decimal
        Get
            Return cNetPointCount
        End Get
        Set(ByVal Value As Decimal)
            If Me.cNetPointCount <> Value Then
                Me.cNetPointCount = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NetPointLeave() As Decimal
        Get
            Return cNetPointLeave
        End Get
        Set(ByVal Value As Decimal)
            If Me.cNetPointLeave <> Value Then
                Me.cNetPointLeave = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If Me.strClassNo <> Value Then
                Me.strClassNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If Me.strDepartmentNo <> Value Then
                Me.strDepartmentNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If Me.strSectionNo <> Value Then
                Me.strSectionNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SaveToDB fills neither MakingPersonNo nor MakingDate. Unless the caller sets them, an insert
    ''' stores an empty string and 1900-01-01.
    ''' </summary>
    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If Me.strMakingPersonNo <> Value Then
                Me.strMakingPersonNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If Me.dtMakingDate <> Value Then
                Me.dtMakingDate = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerContactType() As Int32
        Get
            Return lInnerContactType
        End Get
        Set(ByVal Value As Int32)
            If Me.lInnerContactType <> Value Then
                Me.lInnerContactType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InnerEmployeeNo() As String
        Get
            Return strInnerEmployeeNo
        End Get
        Set(ByVal Value As String)
            If Me.strInnerEmployeeNo <> Value Then
                Me.strInnerEmployeeNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BusinessType() As Int32
        Get
            Return lBusinessType
        End Get
        Set(ByVal Value As Int32)
            If Me.lBusinessType <> Value Then
                Me.lBusinessType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RoleType() As Int32
        Get
            Return lRoleType
        End Get
        Set(ByVal Value As Int32)
            If Me.lRoleType <> Value Then
                Me.lRoleType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

#End Region

#Region "操作数据库基本方法"

    ''' <summary>
    ''' Reads the row for strKey, or for the current ContactNo when strKey is empty, into this
    ''' object. On success the key is kept and the status becomes M_Normal. If there is no
    ''' connection, no matching row, or a runtime error, ClearData wipes the object to an empty
    ''' M_New state and False is returned. When both the argument and the current key are empty, it
    ''' returns False at once without touching the data or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error in this method, for example from DB_IsConnect, jumps to L1 and ends in
        ' the same clear-and-fail path.
        On Error GoTo L1

        If strKey = "" Then strKey = strContactNo

        If strKey = "" Then Return False

        Dim bResult As Boolean = False

        If G_objService.DB_IsConnect Then ' 数据已连接
            ' LoadDataFromDB writes the fields directly rather than through the setters, so
            ' ChangeObjStatus never fires during a load. The status is set once, below.
            If LoadDataFromDB(strKey) Then
                strContactNo = strKey
                bResult = True
            Else
                ' No row was found, or LoadDataFromDB already recorded a read error. Either way
                ' control falls into the clearing path without adding a message of its own.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' 数据全部装载入内存
        lObjStatus = SysObjStatusConstants.M_Normal

        Return bResult

L1:     ' 错误控制

        ' 清空缓冲对象数据
        ClearData()

        ' ClearData above has already reset ContactNo to empty and the status to M_New. After a
        ' failed load the object behaves like a newly constructed one, and a later LoadFromDB()
        ' with no argument returns False at once.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Prepares this object as a template for a new record. Values come from the row for strKey,
    ''' but the status is forced to M_New so that SaveToDB inserts. The key is left in place, so
    ''' SaveToDB would find it in CheckKeyExist and refuse. Before saving, set ContactNo to another
    ''' value, or to empty to get an auto-number.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strContactNo
        If strKey = "" Then Return False

        ' Only an unmodified loaded object takes this shortcut and keeps its in-memory values. In
        ' M_Change or M_New, the call reloads from the database, which discards pending edits.
        If strKey = strContactNo And lObjStatus = SysObjStatusConstants.M_Normal Then
            lObjStatus = SysObjStatusConstants.M_New
            Return True
        End If
        If LoadFromDB(strKey) Then
            lObjStatus = SysObjStatusConstants.M_New
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to its status. M_New inserts after auto-numbering and a key
    ''' check, M_Change updates every column, M_Normal returns True without database work, and any
    ''' other status fails. A successful write sets M_Normal, so two SaveToDB calls in a row issue
    ''' only one statement.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1

        Dim strSql As String
        If G_objService.DB_IsConnect Then ' 数据已连接
            Select Case lObjStatus
                Case SysObjStatusConstants.M_New
                    If strContactNo.Length = 0 Then
                        ' An empty key is replaced by the next value from SB_GetNextIndex, using
                        ' the two names MT_GetMaintainFieldName returns for MT_Contact with index
                        ' 0 and 1, and "0001" as the last argument. The generated key stays in
                        ' ContactNo even if the insert below fails, so a retry reuses it instead
                        ' of requesting another.
                        strContactNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_Contact, 0), G_objService.MT_GetMaintainFieldName(MaintainTypeConstants.MT_Contact, 1), "", "0001")
                    End If
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    ' A duplicate key overwrites strErrorMsg rather than appending to it, and the
                    ' status stays M_New. The caller can then change ContactNo and call SaveToDB
                    ' again.
                    If CheckKeyExist(strContactNo) Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Return SaveToDB
                    End If

                    strSql = GetInsertSQL
                    ' A False return from DB_ExecUpdateSQL sends control to L1, which appends
                    ' ErrorToString() to the message set here. The status is not changed, so the
                    ' same save can be retried.
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.M_Normal
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.M_Change
                    ' The UPDATE rewrites all columns from the current field values, not only
                    ' those that changed, and finds the row by the current ContactNo.
                    strSql = GetUpdateSQL
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.M_Normal
                        Return True
                    
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.M_Normal
                    ' // 数据没有变化，不需要更新
                    Return True
                ' Reached for M_Empty or for any other value assigned through ObjStatus; nothing
                ' is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:     ' 错误控制
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes the row for strKey, or for the current ContactNo when strKey is empty. After a
    ''' successful delete, the object is cleared to an empty M_New state even when strKey named a
    ''' different contact than the one held. On failure the in-memory data is kept as it was.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1

        If strKey.Length = 0 Then strKey = strContactNo
        ' No key was given or held: the message is assigned rather than appended, and no query
        ' runs.
        If strKey.Length = 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Return Delete
        End If

        Dim bResult As Boolean = False

        If G_objService.DB_IsConnect Then
            ' The key goes through SB_FormatSQLString before being placed between quotes, the same
            ' way every string value in this class is embedded.
            Dim strSql As String = "Delete From MTContact Where ContactNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"  
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' ClearData below sets the status to M_New again, along with resetting every
                ' field.
                lObjStatus = SysObjStatusConstants.M_New
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' 清空缓冲对象数据
        ClearData()

        Return bResult

L1:     ' 错误控制
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Runs a SELECT * for the key and copies only the first returned row into the fields. Text is
    ''' converted with SB_MyTrim, numbers with SB_MyVal and dates with DB_MyDate. Returns False when
    ''' no row matches or a runtime error occurs. It sets neither ContactNo nor the status;
    ''' LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        On Error GoTo L0

        ' Starting as Nothing means the error path's CloseRecordset call does nothing if the query
        ' itself fails before a recordset is returned.
        Dim objRec As Recordset = Nothing
        Dim strSql As String = "Select * From MTContact Where ContactNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"


        objRec = G_objService.DB_ExecSelectSQL(strSql, False)

        ' If DB_ExecSelectSQL returned Nothing, reading EOF raises an error that the L0 handler
        ' catches. This gives the same False result as a missing row.
        If objRec.EOF Then
            LoadDataFromDB = False
            CloseRecordset(objRec)
            Exit Function
        End If
        ' The result is set to True before the field reads. If any read fails, the L0 path returns
        ' False, leaving some fields updated and others not; LoadFromDB then wipes them with
        ' ClearData.
        LoadDataFromDB = True

        ' Column names must match the table. A column that cannot be found raises an error, and
        ' the whole load fails through L0.
        strContactNameC = G_objService.SB_MyTrim(objRec.Fields("ContactNameC").Value)
        strContactNameE = G_objService.SB_MyTrim(objRec.Fields("ContactNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(objRec.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(objRec.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRec.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(objRec.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(objRec.Fields("SubLevel").Value)
        lContactType = G_objService.SB_MyVal(objRec.Fields("ContactType").Value)
        strFatherNo = G_objService.SB_MyTrim(objRec.Fields("FatherNo").Value)
        strObjectNo = G_objService.SB_MyTrim(objRec.Fields("ObjectNo").Value)
        strEMail = G_objService.SB_MyTrim(objRec.Fields("EMail").Value)
        strMobile = G_objService.SB_MyTrim(objRec.Fields("Mobile").Value)
        lSexType = G_objService.SB_MyVal(objRec.Fields("SexType").Value)
        strCaller = G_objService.SB_MyTrim(objRec.Fields("Caller").Value)
        dtBirthDay = G_objService.DB_MyDate(objRec.Fields("BirthDay").Value)
        strICQ = G_objService.SB_MyTrim(objRec.Fields("ICQ").Value)
        strHomePage = G_objService.SB_MyTrim(objRec.Fields("HomePage").Value)
        strCountryCode = G_objService.SB_MyTrim(objRec.Fields("CountryCode").Value)
        strZoneCode = G_objService.SB_MyTrim(objRec.Fields("ZoneCode").Value)
        strFaxCode1 = G_objService.SB_MyTrim(objRec.Fields("FaxCode1").Value)
        strFaxCode2 = G_objService.SB_MyTrim(objRec.Fields("FaxCode2").Value)
        strHomeTel = G_objService.SB_MyTrim(objRec.Fields("HomeTel").Value)
        strWorkTel1 = G_objService.SB_MyTrim(objRec.Fields("WorkTel1").Value)
        strWorkTel1Branch = G_objService.SB_MyTrim(objRec.Fields("WorkTel1Branch").Value)
        strWorkTel2 = G_objService.SB_MyTrim(objRec.Fields("WorkTel2").Value)
        strWorkTel2Branch = G_objService.SB_MyTrim(objRec.Fields("WorkTel2Branch").Value)
        strZipCode = G_objService.SB_MyTrim(objRec.Fields("ZipCode").Value)
        strAddress = G_objService.SB_MyTrim(objRec.Fields("Address").Value)
        strPosition = G_objService.SB_MyTrim(objRec.Fields("Position").Value)
        strDepartment = G_objService.SB_MyTrim(objRec.Fields("Department").Value)
        strStandarCode = G_objService.SB_MyTrim(objRec.Fields("StandarCode").Value)
        dtNetPointToETD = G_objService.DB_MyDate(objRec.Fields("NetPointToETD").Value)
        cNetPointCount = G_objService.SB_MyVal(objRec.Fields("NetPointCount").Value)
        cNetPointLeave = G_objService.SB_MyVal(objRec.Fields("NetPointLeave").Value)
        strClassNo = G_objService.SB_MyTrim(objRec.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(objRec.Fields("SectionNo").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        lInnerContactType = G_objService.SB_MyVal(objRec.Fields("InnerContactType").Value)
        strInnerEmployeeNo = G_objService.SB_MyTrim(objRec.Fields("InnerEmployeeNo").Value)
        lBusinessType = G_objService.SB_MyVal(objRec.Fields("BusinessType").Value)
        lRoleType = G_objService.SB_MyVal(objRec.Fields("RoleType").Value)

        ' The recordset is closed here on success and again in the L0 path, so it is released on
        ' both exits.
        CloseRecordset(objRec)
        Exit Function
L0:     ' 错误控制
        CloseRecordset(objRec)
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Builds one UPDATE that sets every column except ContactNo. Strings go through
    ''' SB_FormatSQLString inside single quotes, Int32 and Decimal values are appended unquoted, and
    ''' dates are formatted as yyyy-MM-dd HH:mm:ss. For example, the ClearData value of BirthDay
    ''' becomes BirthDay ='1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSql As String

        strSql = "Update MTContact Set "
        strSql = strSql & "ContactNameC ='" & G_objService.SB_FormatSQLString(strContactNameC) & "',"
        strSql = strSql & "ContactNameE ='" & G_objService.SB_FormatSQLString(strContactNameE) & "',"
        strSql = strSql & "RemberCode ='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "ValidFlag =" & lValidFlag & ","
        strSql = strSql & "DeleteFlag =" & lDeleteFlag & ","
        strSql = strSql & "Note ='" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & "SubLevel =" & lSubLevel & ","
        strSql = strSql & "ContactType =" & lContactType & ","
        strSql = strSql & "FatherNo ='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "ObjectNo ='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "EMail ='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSql = strSql & "Mobile ='" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSql = strSql & "SexType =" & lSexType & ","
        strSql = strSql & "Caller ='" & G_objService.SB_FormatSQLString(strCaller) & "',"
        strSql = strSql & "BirthDay ='" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "ICQ ='" & G_objService.SB_FormatSQLString(strICQ) & "',"
        strSql = strSql & "HomePage ='" & G_objService.SB_FormatSQLString(strHomePage) & "',"
        strSql = strSql & "CountryCode ='" & G_objService.SB_FormatSQLString(strCountryCode) & "',"
        strSql = strSql & "ZoneCode ='" & G_objService.SB_FormatSQLString(strZoneCode) & "',"
        strSql = strSql & "FaxCode1 ='" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"
        strSql = strSql & "FaxCode2 ='" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"
        strSql = strSql & "HomeTel ='" & G_objService.SB_FormatSQLString(strHomeTel) & "',"
        strSql = strSql & "WorkTel1 ='" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"
        strSql = strSql & "WorkTel1Branch ='" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"
        strSql = strSql & "WorkTel2 ='" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"
        strSql = strSql & "WorkTel2Branch ='" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"
        strSql = strSql & "ZipCode ='" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSql = strSql & "Address ='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSql = strSql & "Position ='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & "Department ='" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        strSql = strSql & "StandarCode ='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "NetPointToETD ='" & Format(dtNetPointToETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "NetPointCount =" & cNetPointCount & ","
        strSql = strSql & "NetPointLeave =" & cNetPointLeave & ","
        strSql = strSql & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "InnerContactType =" & lInnerContactType & ","
        strSql = strSql & "InnerEmployeeNo ='" & G_objService.SB_FormatSQLString(strInnerEmployeeNo) & "',"
        strSql = strSql & "BusinessType =" & lBusinessType & ","
        ' The last assignment has no trailing comma, so the Where clause follows directly. Keep it
        ' that way when adding columns.
        strSql = strSql & "RoleType =" & lRoleType & ""
        strSql = strSql & " Where ContactNo ='" & G_objService.SB_FormatSQLString(strContactNo) & "'"

        GetUpdateSQL = strSql
    End Function

    ''' <summary>
    ''' Builds an INSERT naming all columns, including ContactNo, followed by the values in exactly
    ''' the same order. A new column needs matching entries in both lists here, and also in
    ''' LoadDataFromDB, GetUpdateSQL and ClearData. Quoting and the date format follow GetUpdateSQL,
    ''' so ValidFlag and DeleteFlag still at their ClearData value appear as -1,-1 in the values
    ''' list.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSql As String

        strSql = "Insert Into MTContact ("
        strSql = strSql & "ContactNo,"
        strSql = strSql & "ContactNameC,"
        strSql = strSql & "ContactNameE,"
        strSql = strSql & "RemberCode,"
        strSql = strSql & "ValidFlag,"
        strSql = strSql & "DeleteFlag,"
        strSql = strSql & "Note,"
        strSql = strSql & "SubLevel,"
        strSql = strSql & "ContactType,"
        strSql = strSql & "FatherNo,"
        strSql = strSql & "ObjectNo,"
        strSql = strSql & "EMail,"
        strSql = strSql & "Mobile,"
        strSql = strSql & "SexType,"
        strSql = strSql & "Caller,"
        strSql = strSql & "BirthDay,"
        strSql = strSql & "ICQ,"
        strSql = strSql & "HomePage,"
        strSql = strSql & "CountryCode,"
        strSql = strSql & "ZoneCode,"
        strSql = strSql & "FaxCode1,"
        strSql = strSql & "FaxCode2,"
        strSql = strSql & "HomeTel,"
        strSql = strSql & "WorkTel1,"
        strSql = strSql & "WorkTel1Branch,"
        strSql = strSql & "WorkTel2,"
        strSql = strSql & "WorkTel2Branch,"
        strSql = strSql & "ZipCode,"
        strSql = strSql & "Address,"
        strSql = strSql & "Position,"
        strSql = strSql & "Department,"
        strSql = strSql & "StandarCode,"
        strSql = strSql & "NetPointToETD,"
        strSql = strSql & "NetPointCount,"
        strSql = strSql & "NetPointLeave,"
        strSql = strSql & "ClassNo,"
        strSql = strSql & "DepartmentNo,"
        strSql = strSql & "SectionNo,"
        strSql = strSql & "MakingPersonNo,"
        strSql = strSql & "MakingDate,"
        strSql = strSql & "InnerContactType,"
        strSql = strSql & "InnerEmployeeNo,"
        strSql = strSql & "BusinessType,"
        strSql = strSql & "RoleType"
        ' Closes the column list. The values that follow must line up one to one with the names
        ' above, or data lands in the wrong columns.
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNameC) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strContactNameE) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & lValidFlag & ","
        strSql = strSql & lDeleteFlag & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        strSql = strSql & lSubLevel & ","
        strSql = strSql & lContactType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
        strSql = strSql & lSexType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCaller) & "',"
        strSql = strSql & "'" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strICQ) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHomePage) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCountryCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strZoneCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strHomeTel) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSql = strSql & "'" & Format(dtNetPointToETD, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & cNetPointCount & ","
        strSql = strSql & cNetPointLeave & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSql = strSql & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSql = strSql & lInnerContactType & ","
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strInnerEmployeeNo) & "',"
        strSql = strSql & lBusinessType & ","
        ' RoleType is last in both lists and has no trailing comma, so the closing parenthesis
        ' follows directly.
        strSql = strSql & lRoleType & ""
        strSql = strSql & ")"

        GetInsertSQL = strSql
    End Function

#End Region

#Region "对象内部基本处理方法"

    ''' <summary>
    ''' Resets every field: strings to empty, Int32 flags and types to -1, Decimals to 0 and dates
    ''' to 1900-01-01. It sets the status to M_New so the next SaveToDB inserts. Because ContactNo
    ''' is emptied too, LoadFromDB() with no argument fails afterwards. Neither strErrorMsg nor the
    ''' database is touched.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.M_New

        strContactNo = ""
        strContactNameC = ""
        strContactNameE = ""
        strRemberCode = ""
        lValidFlag = -1
        lDeleteFlag = -1
        strNote = ""
        lSubLevel = -1
        lContactType = -1
        strFatherNo = ""
        strObjectNo = ""
        strEMail = ""
        strMobile = ""
        lSexType = -1
        strCaller = ""
        dtBirthDay = CDate("1900-01-01")
        strICQ = ""
        strHomePage = ""
        strCountryCode = ""
        strZoneCode = ""
        strFaxCode1 = ""
        strFaxCode2 = ""
        strHomeTel = ""
        strWorkTel1 = ""
        strWorkTel1Branch = ""
        strWorkTel2 = ""
        strWorkTel2Branch = ""
        strZipCode = ""
        strAddress = ""
        strPosition = ""
        strDepartment = ""
        strStandarCode = ""
        dtNetPointToETD = CDate("1900-01-01")
        cNetPointCount = 0
        cNetPointLeave = 0
        strClassNo = ""
        strDepartmentNo = ""
        strSectionNo = ""
        strMakingPersonNo = ""
        dtMakingDate = CDate("1900-01-01")
        lInnerContactType = -1
        strInnerEmployeeNo = ""
        lBusinessType = -1
        lRoleType = -1

    End Sub

    ''' <summary>
    ''' Called from the constructor, so a new object starts in the same state that ClearData leaves.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every setter except ContactNo's after a real change. Only M_Normal moves, to
    ''' M_Change. M_New stays M_New so an unsaved object is still inserted rather than updated,
    ''' M_Change stays as it is, and M_Empty is left alone, so SaveToDB still rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.M_New

            Case SysObjStatusConstants.M_Change

            Case SysObjStatusConstants.M_Normal
                lObjStatus = SysObjStatusConstants.M_Change
            Case SysObjStatusConstants.M_Empty

        End Select
    End Sub
    ''' <summary>
    ''' Returns True when a row with the given key exists, by selecting just ContactNo and testing
    ''' EOF. It has no error handler of its own, so a runtime error here passes up to SaveToDB's On
    ''' Error handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objRec As Recordset
        Dim strSql As String

        strSql = "Select ContactNo From MTContact Where ContactNo='" & G_objService.SB_FormatSQLString(strNo) & "'"
        objRec = G_objService.DB_ExecSelectSQL(strSql, False)
        If objRec.EOF Then
            CloseRecordset(objRec)
            Return False
        Else
            CloseRecordset(objRec)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Closes only a recordset that is not Nothing and has the adStateOpen bit set in State. The
    ''' bit test is needed because State can combine several flags. Calling this on Nothing or on an
    ''' already closed recordset does nothing.
    ''' </summary>
    Private Sub CloseRecordset(ByVal objRec As Recordset)
        If objRec IsNot Nothing AndAlso (objRec.State And ObjectStateEnum.adStateOpen) <> 0 Then
            objRec.Close()
        End If
    End Sub

#End Region

End Class
