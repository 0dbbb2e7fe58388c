' Maps one row of the MTContact table onto an object with one property per column, and tracks
' whether the copy in memory must be inserted, updated or left alone. Every database call goes
' through G_objService, which SetService assigns only when the given server reports a connection.
' Field setters mark a loaded record as changed through ChangeObjStatus. SaveToDB reads that
' status to choose an INSERT (after CheckKeyExist), an UPDATE, or no write. LoadFromDB and Delete
' reset every field through ClearData when a load fails or the held record is removed. Operations
' report failure by returning False and leaving text in ErrorMessage.
Imports CalvoBex.SysConst

Public Class MTContact
    ''' <summary>
    ''' Going through SetDefaultNew gives every string field "" and both dates 1900-01-01 instead of
    ''' type defaults, with ObjStatus at csNotLoad, so the first SaveToDB of a fresh object takes
    ''' the insert path.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' G_objService is assigned only when objSvc reports a connection; on False any service set
    ''' earlier stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '对象状态
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Plain assignment with no side effects: it does not run ChangeObjStatus, so callers can force
    ''' any state, including csCopyLoaded, which SaveToDB rejects.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal strValue As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> strValue Then
                lObjStatus = strValue
            End If
        End Set
    End Property

    '最后一次错误信息
    Dim strErrorMsg As String
    ''' <summary>
    ''' The failing step sets this directly, and each error handler then extends it with
    ''' ErrorToString(). It is not cleared when a later call succeeds, so read it only right after a
    ''' False result.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '编号
    Private strContactNo As String
    ''' <summary>
    ''' Unlike the other field setters, it neither compares nor calls ChangeObjStatus, so
    ''' renumbering alone does not count as an edit. The number is the fallback key for LoadFromDB,
    ''' CopyFromDB and Delete, the key SaveToDB checks and inserts, and the WHERE target of
    ''' GetUpdateSQL. An edited, renumbered object therefore updates the row under its new number.
    ''' </summary>
    Public Property ContactNo() As String
        Get
            Return strContactNo
        End Get
        Set(ByVal strValue As String)
            strContactNo = strValue
        End Set
    End Property
    '姓名C
    Private strContactNameC As String
    Public Property ContactNameC() As String
        Get
            Return strContactNameC
        End Get
        Set(ByVal strValue As String)
            ' Each field setter returns early on an equal value. Reassigning the same text leaves
            ' a csLoaded object csLoaded, and a later SaveToDB writes nothing; only a real change
            ' reaches ChangeObjStatus. For strings, VB's = treats Nothing and "" as equal.
            If strContactNameC = strValue Then Exit Property
            strContactNameC = strValue
            ChangeObjStatus()
        End Set
    End Property
    '姓名E
    Private strContactNameE As String
    Public Property ContactNameE() As String
        Get
            Return strContactNameE
        End Get
        Set(ByVal strValue As String)
            If strContactNameE = strValue Then Exit Property
            strContactNameE = strValue
            ChangeObjStatus()
        End Set
    End Property
    '助记码
    Private strRemberCode As String
    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal strValue As String)
            If strRemberCode = strValue Then Exit Property
            strRemberCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    '有效标志
    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal lngValue As Integer)
            If lValidFlag = lngValue Then Exit Property
            lValidFlag = lngValue
            ChangeObjStatus()
        End Set
    End Property
    '删除标志
    Private lDeleteFlag As Integer
    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal lngValue As Integer)
            If lDeleteFlag = lngValue Then Exit Property
            lDeleteFlag = lngValue
            ChangeObjStatus()
        End Set
    End Property
    '备注
    Private strNote As String
    Public Property Note() As String
        Get
            Return strNote
        End Get
        Set(ByVal strValue As String)
            If strNote = strValue Then Exit Property
            strNote = strValue
            ChangeObjStatus()
        End Set
    End Property
    '级别
    Private lSubLevel As Integer
    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal lngValue As Integer)
            If lSubLevel = lngValue Then Exit Property
            lSubLevel = lngValue
            ChangeObjStatus()
        End Set
    End Property
    '关系人类型：0-未定义，1-个人，2-单位
    Private lContactType As Integer
    Public Property ContactType() As Integer
        Get
            Return lContactType
        End Get
        Set(ByVal lngValue As Integer)
            If lContactType = lngValue Then Exit Property
            lContactType = lngValue
            ChangeObjStatus()
        End Set
    End Property
    '父节点编号
    Private strFatherNo As String
    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal strValue As String)
            If strFatherNo = strValue Then Exit Property
            strFatherNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    '对应类型代码
    Private strObjectNo As String
    Public Property ObjectNo() As String
        Get
            Return strObjectNo
        End Get
        Set(ByVal strValue As String)
            If strObjectNo = strValue Then Exit Property
            strObjectNo = strValue
            ChangeObjStatus()
        End Set
    End Property
    'EMail
    Private strEMail As String
    Public Property EMail() As String
        Get
            Return strEMail
        End Get
        Set(ByVal strValue As String)
            If strEMail = strValue Then Exit Property
            strEMail = strValue
            ChangeObjStatus()
        End Set
    End Property
    '手机
    Private strMobile As String
    Public Property Mobile() As String
        Get
            Return strMobile
        End Get
        Set(ByVal strValue As String)
            If strMobile = strValue Then Exit Property
            strMobile = strValue
            ChangeObjStatus()
        End Set
    End Property
    '性别：0-未定义，1-男，2-女
    Private lSexType As Integer
    Public Property SexType() As Integer
        Get
            Return lSexType
        End Get
        Set(ByVal lngValue As Integer)
            If lSexType = lngValue Then Exit Property
            lSexType = lngValue
            ChangeObjStatus()
        End Set
    End Property
    '称谓
    Private strCaller As String
    Public Property Caller() As String
        Get
            Return strCaller
        End Get
        Set(ByVal strValue As String)
            If strCaller = strValue Then Exit Property
            strCaller = strValue
            ChangeObjStatus()
        End Set
    End Property
    '生日
    Private dtBirthDay As DateTime
    Public Property BirthDay() As DateTime
        Get
            Return dtBirthDay
        End Get
        Set(ByVal lngValue As DateTime)
            ' DateTime equality includes the time part, so the same date with a different time
            ' counts as a change. GetUpdateSQL and GetInsertSQL write the value down to the
            ' second.
            If dtBirthDay = lngValue Then Exit Property
            dtBirthDay = lngValue
            ChangeObjStatus()
        End Set
    End Property
    'ICQ
    Private strICQ As String
    Public Property ICQ() As String
        Get
            Return strICQ
        End Get
        Set(ByVal strValue As String)
            If strICQ = strValue Then Exit Property
            strICQ = strValue
            ChangeObjStatus()
        End Set
    End Property
    'HomePage
    Private strHomePage As String
    Public Property HomePage() As String
        Get
            Return strHomePage
        End Get
        Set(ByVal strValue As String)
            If strHomePage = strValue Then Exit Property
            strHomePage = strValue
            ChangeObjStatus()
        End Set
    End Property
    '国家区号
    Private strCountryCode As String
    Public Property CountryCode() As String
        Get
            Return strCountryCode
        End Get
        Set(ByVal strValue As String)
            If strCountryCode = strValue Then Exit Property
            strCountryCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    '区域代码
    Private strZoneCode As String
    Public Property ZoneCode() As String
        Get
            Return strZoneCode
        End Get
        Set(ByVal strValue As String)
            If strZoneCode = strValue Then Exit Property
            strZoneCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    '传真区号1
    Private strFaxCode1 As String
    Public Property FaxCode1() As String
        Get
            Return strFaxCode1
        End Get
        Set(ByVal strValue As String)
            If strFaxCode1 = strValue Then Exit Property
            strFaxCode1 = strValue
            ChangeObjStatus()
        End Set
    End Property
    '传真区号2
    Private strFaxCode2 As String
    Public Property FaxCode2() As String
        Get
            Return strFaxCode2
        End Get
        Set(ByVal strValue As String)
            If strFaxCode2 = strValue Then Exit Property
            strFaxCode2 = strValue
            ChangeObjStatus()
        End Set
    End Property
    '住宅电话
    Private strHomeTel As String
    Public Property HomeTel() As String
        Get
            Return strHomeTel
        End Get
        Set(ByVal strValue As String)
            If strHomeTel = strValue Then Exit Property
            strHomeTel = strValue
            ChangeObjStatus()
        End Set
    End Property
    '工作电话1
    Private strWorkTel1 As String
    Public Property WorkTel1() As String
        Get
            Return strWorkTel1
        End Get
        Set(ByVal strValue As String)
            If strWorkTel1 = strValue Then Exit Property
            strWorkTel1 = strValue
            ChangeObjStatus()
        End Set
    End Property
    '分机1
    Private strWorkTel1Branch As String
    Public Property WorkTel1Branch() As String
        Get
            Return strWorkTel1Branch
        End Get
        Set(ByVal strValue As String)
            If strWorkTel1Branch = strValue Then Exit Property
            strWorkTel1Branch = strValue
            ChangeObjStatus()
        End Set
    End Property
    '工作电话2
    Private strWorkTel2 As String
    Public Property WorkTel2() As String
        Get
            Return strWorkTel2
        End Get
        Set(ByVal strValue As String)
            If strWorkTel2 = strValue Then Exit Property
            strWorkTel2 = strValue
            ChangeObjStatus()
        End Set
    End Property
    '分机2
    Private strWorkTel2Branch As String
    Public Property WorkTel2Branch() As String
        Get
            Return strWorkTel2Branch
        End Get
        Set(ByVal strValue As String)
            If strWorkTel2Branch = strValue Then Exit Property
            strWorkTel2Branch = strValue
            ChangeObjStatus()
        End Set
    End Property
    '邮政编码
    Private strZipCode As String
    Public Property ZipCode() As String
        Get
            Return strZipCode
        End Get
        Set(ByVal strValue As String)
            If strZipCode = strValue Then Exit Property
            strZipCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    '地址
    Private strAddress As String
    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal strValue As String)
            If strAddress = strValue Then Exit Property
            strAddress = strValue
            ChangeObjStatus()
        End Set
    End Property
    '职务
    Private strPosition As String
    Public Property Position() As String
        Get
            Return strPosition
        End Get
        Set(ByVal strValue As String)
            If strPosition = strValue Then Exit Property
            strPosition = strValue
            ChangeObjStatus()
        End Set
    End Property
    '所在部门
    Private strDepartment As String
    Public Property Department() As String
        Get
            Return strDepartment
        End Get
        Set(ByVal strValue As String)
            If strDepartment = strValue Then Exit Property
            strDepartment = strValue
            ChangeObjStatus()
        End Set
    End Property
    '标准代码
    Private strStandarCode As String
    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal strValue As String)
            If strStandarCode = strValue Then Exit Property
            strStandarCode = strValue
            ChangeObjStatus()
        End Set
    End Property
    'NetPoint到期日
    Private dtNetPointToETD As DateTime
    Public Property NetPointToETD() As DateTime
        Get
            Return dtNetPointToETD
        End Get
        Set(ByVal lngValue As DateTime)
            If dtNetPointToETD = lngValue Then Exit Property
            dtNetPointToETD = lngValue
            ChangeObjStatus()
        End Set
    End Property
    'NetPoint总数
    Private cNetPointCount As Decimal
    Public Property NetPointCount() As Decimal
        Get
            Return cNetPointCount
        End Get
        Set(ByVal cakValue As Decimal)
            ' Decimal comparison is by value, so 5 and 5.00 are equal and do not mark the object
            ' changed.
            If cNetPointCount = cakValue Then Exit Property
            cNetPointCount = cakValue
            ChangeObjStatus()
        End Set
    End Property
    'NetPoint剩余量
    Private cNetPointLeave As Decimal
    Public Property NetPointLeave() As Decimal
        Get
            Return cNetPointLeave
        End Get
        Set(ByVal cakValue As Decimal)
            If cNetPointLeave = cakValue Then Exit Property
            cNetPointLeave = cakValue
            ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Returns True only when a row with the key exists. An empty key falls back to ContactNo; if
    ''' that is also empty, it returns False at once without clearing fields or setting a message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        Dim blnRet As Boolean
        On Error GoTo L1
        If strKey = "" Then strKey = strContactNo
        If strKey = "" Then Return False

        blnRet = False

        ' A missing row, a failed read and any runtime error, including a call on an unset
        ' G_objService, all arrive at L1.
        If G_objService.DB_IsConnect() Then
            If LoadDataFromDB(strKey) Then
                ' LoadDataFromDB never reads the ContactNo column, so the number is taken from the
                ' key here.
                strContactNo = strKey
                blnRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The status is set directly, bypassing ChangeObjStatus, so the values just read count as
        ' unchanged.
        lObjStatus = SysObjStatusConstants.csLoaded
        LoadFromDB = blnRet
        Exit Function

L1:
        ' Any failure leaves the object empty and csNotLoad, discarding what it held before, even
        ' unsaved edits. A missing row sets no message of its own, so ErrorMessage then gets only
        ' the ErrorToString() text.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a record as a template for a new one: on success the object holds that row's values
    ''' but is csNotLoad, so SaveToDB inserts instead of updating. Example: CopyFromDB("C001"), set
    ''' ContactNo = "C002", then SaveToDB. CheckKeyExist("C002") finds nothing, the INSERT runs and
    ''' the object becomes csLoaded. Saving without renumbering fails, because "C001" already
    ''' exists.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        If strKey = "" Then strKey = strContactNo
        If strKey = "" Then Return False

        ' When the requested row is already held unchanged, the database is not read again and
        ' only the status flips. A csCreated object with the same key skips this branch and is
        ' reloaded, which discards its edits.
        If strKey = strContactNo And lObjStatus = SysObjStatusConstants.csLoaded Then
            lObjStatus = SysObjStatusConstants.csNotLoad
            Return True
        End If

        If Me.LoadFromDB(strKey) Then
            ' Edits made after this leave the status at csNotLoad, because ChangeObjStatus acts
            ' only on csLoaded.
            lObjStatus = SysObjStatusConstants.csNotLoad
            Return True
        End If

        Return False
    End Function

    ''' <summary>
    ''' Picks the statement from ObjStatus. csNotLoad inserts and csCreated updates. csLoaded has
    ''' nothing to write and reports True. Any other state, csCopyLoaded among them, fails. A
    ''' successful write moves the object to csLoaded.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        On Error GoTo L1

        Dim strSql As String
        Dim blnRet As Boolean

        If Not G_objService.DB_IsConnect() Then
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Select Case lObjStatus
            Case SysObjStatusConstants.csNotLoad
                ' An insert is refused when the number is already taken. This early return
                ' bypasses L1, so the message gets no ErrorToString() text. CheckKeyExist has no
                ' handler of its own, so an exception raised inside it lands in L1 here.
                If Me.CheckKeyExist(strContactNo) Then
                    blnRet = False
                    strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                    Return blnRet
                Else
                    strSql = Me.GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.csLoaded
                        blnRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                End If
            Case SysObjStatusConstants.csCreated
                ' GetUpdateSQL rewrites every column, not only the changed ones, in the row
                ' matched by the current ContactNo.
                strSql = Me.GetUpdateSQL()

                If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                    lObjStatus = SysObjStatusConstants.csLoaded
                    blnRet = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo L1
                End If
            Case SysObjStatusConstants.csLoaded
                blnRet = True
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo L1
        End Select
        SaveToDB = blnRet
        Exit Function
L1:
        ' Every jump here follows a message set just before it, and ErrorToString() is appended to
        ' that message.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' An empty strKey falls back to the current ContactNo. A key other than the loaded one still
    ''' deletes that row but leaves this object as it is.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSql As String
        Dim blnRet As Boolean

        On Error GoTo L1

        If strKey = "" Then strKey = strContactNo
        If strKey = "" Then
            blnRet = False
            strErrorMsg = "请输入编号!"
            Return blnRet
        End If

        blnRet = False
        If G_objService.DB_IsConnect() Then
            ' Single quotes in the key are doubled so the key stays one string literal: a key A'1
            ' becomes Where ContactNo= 'A''1'.
            strSql = "Delete From MTContact Where ContactNo= '" & Replace(strKey, "'", "''") & "'"
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' The status is reset only when the deleted key is the held one; deleting another
                ' number leaves this object's state alone.
                If strKey = strContactNo Then lObjStatus = SysObjStatusConstants.csNotLoad
                blnRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            blnRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached only after a successful delete. When strKey named the held record, every field is
        ' reset and the state is csNotLoad, so saving again inserts a fresh row under the cleared,
        ' empty number.
        If strKey = strContactNo Then ClearData()
        Delete = blnRet
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row into the fields without touching ContactNo or ObjStatus, which LoadFromDB sets
    ''' afterwards. When no row matches, it returns False without setting a message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean

        On Error GoTo L0
        Dim rsTmp As ADODB.Recordset
        ' The key is quoted by doubling single quotes, the same way Delete, GetUpdateSQL and
        ' CheckKeyExist build their WHERE clauses.
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From MTContact Where ContactNo = '" & Replace(strKey, "'", "''") & "'", False)
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' Each column goes through a G_objService helper chosen by field type: SB_MyTrim for text,
        ' SB_MyVal for the integer and decimal fields, DB_MyDate for the two dates. A failure
        ' partway leaves the earlier fields overwritten; LoadFromDB's ClearData then empties them
        ' all.
        strContactNameC = G_objService.SB_MyTrim(rsTmp.Fields("ContactNameC").Value)
        strContactNameE = G_objService.SB_MyTrim(rsTmp.Fields("ContactNameE").Value)
        strRemberCode = G_objService.SB_MyTrim(rsTmp.Fields("RemberCode").Value)
        lValidFlag = G_objService.SB_MyVal(rsTmp.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(rsTmp.Fields("DeleteFlag").Value)
        strNote = G_objService.SB_MyTrim(rsTmp.Fields("Note").Value)
        lSubLevel = G_objService.SB_MyVal(rsTmp.Fields("SubLevel").Value)
        lContactType = G_objService.SB_MyVal(rsTmp.Fields("ContactType").Value)
        strFatherNo = G_objService.SB_MyTrim(rsTmp.Fields("FatherNo").Value)
        strObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("ObjectNo").Value)
        strEMail = G_objService.SB_MyTrim(rsTmp.Fields("EMail").Value)
        strMobile = G_objService.SB_MyTrim(rsTmp.Fields("Mobile").Value)
        lSexType = G_objService.SB_MyVal(rsTmp.Fields("SexType").Value)
        strCaller = G_objService.SB_MyTrim(rsTmp.Fields("Caller").Value)
        dtBirthDay = G_objService.DB_MyDate(rsTmp.Fields("BirthDay").Value)
        strICQ = G_objService.SB_MyTrim(rsTmp.Fields("ICQ").Value)
        strHomePage = G_objService.SB_MyTrim(rsTmp.Fields("HomePage").Value)
        strCountryCode = G_objService.SB_MyTrim(rsTmp.Fields("CountryCode").Value)
        strZoneCode = G_objService.SB_MyTrim(rsTmp.Fields("ZoneCode").Value)
        strFaxCode1 = G_objService.SB_MyTrim(rsTmp.Fields("FaxCode1").Value)
        strFaxCode2 = G_objService.SB_MyTrim(rsTmp.Fields("FaxCode2").Value)
        strHomeTel = G_objService.SB_MyTrim(rsTmp.Fields("HomeTel").Value)
        strWorkTel1 = G_objService.SB_MyTrim(rsTmp.Fields("WorkTel1").Value)
        strWorkTel1Branch = G_objService.SB_MyTrim(rsTmp.Fields("WorkTel1Branch").Value)
        strWorkTel2 = G_objService.SB_MyTrim(rsTmp.Fields("WorkTel2").Value)
        strWorkTel2Branch = G_objService.SB_MyTrim(rsTmp.Fields("WorkTel2Branch").Value)
        strZipCode = G_objService.SB_MyTrim(rsTmp.Fields("ZipCode").Value)
        strAddress = G_objService.SB_MyTrim(rsTmp.Fields("Address").Value)
        strPosition = G_objService.SB_MyTrim(rsTmp.Fields("Position").Value)
        strDepartment = G_objService.SB_MyTrim(rsTmp.Fields("Department").Value)
        strStandarCode = G_objService.SB_MyTrim(rsTmp.Fields("StandarCode").Value)
        dtNetPointToETD = G_objService.DB_MyDate(rsTmp.Fields("NetPointToETD").Value)
        cNetPointCount = G_objService.SB_MyVal(rsTmp.Fields("NetPointCount").Value)
        cNetPointLeave = G_objService.SB_MyVal(rsTmp.Fields("NetPointLeave").Value)
        rsTmp.Close()
        Exit Function

L0:
        ' After this returns False, LoadFromDB's own handler appends ErrorToString() again, so the
        ' same text can appear twice.
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset may be Nothing or already closed when the error struck, hence both checks
        ' before Close.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ADODB.ObjectStateEnum.adStateOpen Then rsTmp.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds an UPDATE of all 34 non-key columns. Text goes through SB_FormatSQLString inside
    ''' quotes, integers and decimals are left unquoted, and dates are quoted as yyyy-MM-dd
    ''' HH:mm:ss. Example: after ClearData, BirthDay becomes BirthDay='1900-01-01 00:00:00' and
    ''' ValidFlag becomes ValidFlag=0.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        GetUpdateSQL = "Update MTContact Set "
        GetUpdateSQL = GetUpdateSQL & "ContactNameC='" & G_objService.SB_FormatSQLString(strContactNameC) & "',"
        GetUpdateSQL = GetUpdateSQL & "ContactNameE='" & G_objService.SB_FormatSQLString(strContactNameE) & "',"
        GetUpdateSQL = GetUpdateSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ValidFlag=" & lValidFlag & ","
        GetUpdateSQL = GetUpdateSQL & "DeleteFlag=" & lDeleteFlag & ","
        GetUpdateSQL = GetUpdateSQL & "Note='" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetUpdateSQL = GetUpdateSQL & "SubLevel=" & lSubLevel & ","
        GetUpdateSQL = GetUpdateSQL & "ContactType=" & lContactType & ","
        GetUpdateSQL = GetUpdateSQL & "FatherNo='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        GetUpdateSQL = GetUpdateSQL & "EMail='" & G_objService.SB_FormatSQLString(strEMail) & "',"
        GetUpdateSQL = GetUpdateSQL & "Mobile='" & G_objService.SB_FormatSQLString(strMobile) & "',"
        GetUpdateSQL = GetUpdateSQL & "SexType=" & lSexType & ","
        GetUpdateSQL = GetUpdateSQL & "Caller='" & G_objService.SB_FormatSQLString(strCaller) & "',"
        GetUpdateSQL = GetUpdateSQL & "BirthDay='" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "ICQ='" & G_objService.SB_FormatSQLString(strICQ) & "',"
        GetUpdateSQL = GetUpdateSQL & "HomePage='" & G_objService.SB_FormatSQLString(strHomePage) & "',"
        GetUpdateSQL = GetUpdateSQL & "CountryCode='" & G_objService.SB_FormatSQLString(strCountryCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "ZoneCode='" & G_objService.SB_FormatSQLString(strZoneCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "FaxCode1='" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"
        GetUpdateSQL = GetUpdateSQL & "FaxCode2='" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"
        GetUpdateSQL = GetUpdateSQL & "HomeTel='" & G_objService.SB_FormatSQLString(strHomeTel) & "',"
        GetUpdateSQL = GetUpdateSQL & "WorkTel1='" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"
        GetUpdateSQL = GetUpdateSQL & "WorkTel1Branch='" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"
        GetUpdateSQL = GetUpdateSQL & "WorkTel2='" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"
        GetUpdateSQL = GetUpdateSQL & "WorkTel2Branch='" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"
        GetUpdateSQL = GetUpdateSQL & "ZipCode='" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        GetUpdateSQL = GetUpdateSQL & "Position='" & G_objService.SB_FormatSQLString(strPosition) & "',"
        GetUpdateSQL = GetUpdateSQL & "Department='" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        GetUpdateSQL = GetUpdateSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        GetUpdateSQL = GetUpdateSQL & "NetPointToETD='" & Format(dtNetPointToETD, "yyyy-MM-dd HH:mm:ss") & "',"
        GetUpdateSQL = GetUpdateSQL & "NetPointCount=" & cNetPointCount & ","
        ' The last assignment has no trailing comma because the WHERE clause follows directly;
        ' keep it that way when appending a column.
        GetUpdateSQL = GetUpdateSQL & "NetPointLeave=" & cNetPointLeave & ""
        ' ContactNo itself never appears in the SET list; this clause only picks the row.
        GetUpdateSQL = GetUpdateSQL & " Where ContactNo='" & Replace(strContactNo, "'", "''") & "'"
    End Function

    ''' <summary>
    ''' The column list and the Values list run in the same order, 35 entries each. A new column
    ''' must go into both at matching positions, and also into GetUpdateSQL, LoadDataFromDB and
    ''' ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        GetInsertSQL = "Insert Into MTContact ("
        GetInsertSQL = GetInsertSQL & "ContactNo,"
        GetInsertSQL = GetInsertSQL & "ContactNameC,"
        GetInsertSQL = GetInsertSQL & "ContactNameE,"
        GetInsertSQL = GetInsertSQL & "RemberCode,"
        GetInsertSQL = GetInsertSQL & "ValidFlag,"
        GetInsertSQL = GetInsertSQL & "DeleteFlag,"
        GetInsertSQL = GetInsertSQL & "Note,"
        GetInsertSQL = GetInsertSQL & "SubLevel,"
        GetInsertSQL = GetInsertSQL & "ContactType,"
        GetInsertSQL = GetInsertSQL & "FatherNo,"
        GetInsertSQL = GetInsertSQL & "ObjectNo,"
        GetInsertSQL = GetInsertSQL & "EMail,"
        GetInsertSQL = GetInsertSQL & "Mobile,"
        GetInsertSQL = GetInsertSQL & "SexType,"
        GetInsertSQL = GetInsertSQL & "Caller,"
        GetInsertSQL = GetInsertSQL & "BirthDay,"
        GetInsertSQL = GetInsertSQL & "ICQ,"
        GetInsertSQL = GetInsertSQL & "HomePage,"
        GetInsertSQL = GetInsertSQL & "CountryCode,"
        GetInsertSQL = GetInsertSQL & "ZoneCode,"
        GetInsertSQL = GetInsertSQL & "FaxCode1,"
        GetInsertSQL = GetInsertSQL & "FaxCode2,"
        GetInsertSQL = GetInsertSQL & "HomeTel,"
        GetInsertSQL = GetInsertSQL & "WorkTel1,"
        GetInsertSQL = GetInsertSQL & "WorkTel1Branch,"
        GetInsertSQL = GetInsertSQL & "WorkTel2,"
        GetInsertSQL = GetInsertSQL & "WorkTel2Branch,"
        GetInsertSQL = GetInsertSQL & "ZipCode,"
        GetInsertSQL = GetInsertSQL & "Address,"
        GetInsertSQL = GetInsertSQL & "Position,"
        GetInsertSQL = GetInsertSQL & "Department,"
        GetInsertSQL = GetInsertSQL & "StandarCode,"
        GetInsertSQL = GetInsertSQL & "NetPointToETD,"
        GetInsertSQL = GetInsertSQL & "NetPointCount,"
        GetInsertSQL = GetInsertSQL & "NetPointLeave"
        GetInsertSQL = GetInsertSQL & ") Values("
        ' Values follow the same quoting rules as GetUpdateSQL; ContactNo is written as it stands,
        ' with no check for empty.
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactNameC) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strContactNameE) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        GetInsertSQL = GetInsertSQL & "" & lValidFlag & ","
        GetInsertSQL = GetInsertSQL & "" & lDeleteFlag & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strNote) & "',"
        GetInsertSQL = GetInsertSQL & "" & lSubLevel & ","
        GetInsertSQL = GetInsertSQL & "" & lContactType & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strEMail) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strMobile) & "',"
        GetInsertSQL = GetInsertSQL & "" & lSexType & ","
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCaller) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtBirthDay, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strICQ) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strHomePage) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strCountryCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strZoneCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFaxCode1) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strFaxCode2) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strHomeTel) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strWorkTel1) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strWorkTel1Branch) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strWorkTel2) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strWorkTel2Branch) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strPosition) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strDepartment) & "',"
        GetInsertSQL = GetInsertSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        GetInsertSQL = GetInsertSQL & "'" & Format(dtNetPointToETD, "yyyy-MM-dd HH:mm:ss") & "',"
        GetInsertSQL = GetInsertSQL & "" & cNetPointCount & ","
        GetInsertSQL = GetInsertSQL & "" & cNetPointLeave & ""
        GetInsertSQL = GetInsertSQL & ")"
    End Function

    ''' <summary>
    ''' Public, so callers can reset the object. It also returns the status to csNotLoad, which
    ''' makes the next SaveToDB an insert. ErrorMessage is left untouched.
    ''' </summary>
    Public Sub ClearData()
        lObjStatus = SysObjStatusConstants.csNotLoad
        strContactNo = ""   '编号
        strContactNameC = ""   '姓名C
        strContactNameE = ""   '姓名E
        strRemberCode = ""   '助记码
        lValidFlag = 0   '有效标志
        lDeleteFlag = 0   '删除标志
        strNote = ""   '备注
        lSubLevel = 0   '级别
        lContactType = 0   '关系人类型：0-未定义，1-个人，2-单位
        strFatherNo = ""   '父节点编号
        strObjectNo = ""   '对应类型代码
        strEMail = ""   'EMail
        strMobile = ""   '手机
        lSexType = 0   '性别：0-未定义，1-男，2-女
        strCaller = ""   '称谓
        ' The string is converted implicitly to DateTime, so 1 January 1900 serves as the empty
        ' date instead of DateTime's own default. Once saved, it reads 1900-01-01 00:00:00.
        dtBirthDay = "1900-01-01"   '生日
        strICQ = ""   'ICQ
        strHomePage = ""   'HomePage
        strCountryCode = ""   '国家区号
        strZoneCode = ""   '区域代码
        strFaxCode1 = ""   '传真区号1
        strFaxCode2 = ""   '传真区号2
        strHomeTel = ""   '住宅电话
        strWorkTel1 = ""   '工作电话1
        strWorkTel1Branch = ""   '分机1
        strWorkTel2 = ""   '工作电话2
        strWorkTel2Branch = ""   '分机2
        strZipCode = ""   '邮政编码
        strAddress = ""   '地址
        strPosition = ""   '职务
        strDepartment = ""   '所在部门
        strStandarCode = ""   '标准代码
        dtNetPointToETD = "1900-01-01"   'NetPoint到期日
        cNetPointCount = 0   'NetPoint总数
        cNetPointLeave = 0   'NetPoint剩余量

    End Sub


    ''' <summary>
    ''' Only the constructor calls this.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only csLoaded changes: it becomes csCreated, which SaveToDB turns into an UPDATE. csCreated
    ''' is already marked changed, csNotLoad already inserts on save, and csCopyLoaded stays as it
    ''' is, so those cases do nothing.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.csLoaded
                lObjStatus = SysObjStatusConstants.csCreated
            Case SysObjStatusConstants.csCreated
            Case SysObjStatusConstants.csCopyLoaded
            Case SysObjStatusConstants.csNotLoad
        End Select
    End Sub


    ''' <summary>
    ''' Returns True when any row has the number. It has no error handler, so a failed query raises
    ''' to the caller, where SaveToDB's On Error takes it.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim rsTmp As ADODB.Recordset

        rsTmp = G_objService.DB_ExecSelectSQL("Select ContactNo From MTContact Where ContactNo='" & Replace(strNo, "'", "''") & "'", False)
        ' Both paths close the recordset before leaving.
        If rsTmp.EOF Then
            CheckKeyExist = False
            rsTmp.Close()
            Exit Function
        End If

        rsTmp.Close()
        CheckKeyExist = True
    End Function

End Class
