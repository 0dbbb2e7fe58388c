' Keeps one MySaleDiary row in private fields and moves it between memory and the database through
' G_objService, which SetService assigns. Every column property's setter except MySaleDiaryID's
' calls ChangeObjStatus, but only when the value actually differs. That moves a row read by
' LoadFromDB from objOldSaved to objChangeSaved, while a new or cleared object stays objNoSaved.
' SaveToDB reads that status to choose an INSERT from GetInsertSQL, an UPDATE from GetUpdateSQL,
' or no work at all. LoadFromDB fills the fields through LoadDataFromDB, CopyFromDB turns a loaded
' row into an unsaved copy, and Delete removes a row by key. Failures show up as a False result
' plus text in ErrorMessage.
Option Strict Off
Option Explicit On 

Imports ADODB

''' <summary>
''' Option Strict Off above lets the string literals in ClearData and the helper results in
''' LoadDataFromDB be assigned to Date, Integer and Decimal fields, with the conversion done at run
''' time.
''' </summary>
Public Class MySaleDiary
    Sub New()
        ' Every instance starts in the cleared state, with ID -1 and status objNoSaved. The first
        ' SaveToDB on an untouched object therefore inserts a row, and LoadFromDB or Delete called
        ' without a key return False because the ID is negative.
        SetDefaultNew() '设置缺省值   
    End Sub
#Region "属性及方法"
    ' 设置服务器
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' Only a service that reports an open connection is accepted. A Nothing argument raises an
        ' exception here, since this function has no error handler.
        If objSvc.DB_IsConnect Then
            ' Every database method in this class goes through this one service, so this
            ' assignment has to happen before LoadFromDB, CopyFromDB, SaveToDB or Delete is used.
            G_objService = objSvc
            SetService = True
        Else
            ' The previously assigned service, if any, is kept unchanged when the new one is
            ' rejected.
            SetService = False
        End If
    End Function

    '对象状态
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' objNoSaved means SaveToDB will insert, objChangeSaved means it will update, and
            ' objOldSaved means it has nothing to write. Any other value makes SaveToDB fail with
            ' a status message.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing the status directly skips ChangeObjStatus, so a caller can force an insert,
            ' an update or a no-op save. The check only avoids rewriting an equal value.
            If lObjStatus <> Value Then lObjStatus = Value
        End Set
    End Property
    '错误信息
    Private strErrorMsg As String
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Each failure path either replaces this text with its own message or appends the
            ' current run-time error description to it. ClearData leaves it alone, so a failure
            ' that only appends can still show text left from an earlier call.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' 编号
    Private lMySaleDiaryID As Integer
    ' 所属销售资料编号
    Private lSaleBaseID As Integer
    ' 销售客户编号
    Private strSaleCompanyNo As String
    ' 销售客户名称
    Private strSaleCompanyName As String
    ' 地址
    Private strAddress As String
    ' 联系人1
    Private strContactor1 As String
    ' 职务1
    Private strActor1 As String
    ' 电话1
    Private strTel1 As String
    ' 传真1
    Private strFax1 As String
    ' 手机编号1
    Private strMobileCode1 As String
    ' 联系人2
    Private strContactor2 As String
    ' 职务2
    Private strActor2 As String
    ' 电话2
    Private strTel2 As String
    ' 传真2
    Private strFax2 As String
    ' 手机编号2
    Private strMobileCode2 As String
    ' 联系人3
    Private strContactor3 As String
    ' 职务3
    Private strActor3 As String
    ' 电话3
    Private strTel3 As String
    ' 传真3
    Private strFax3 As String
    ' 手机编号3
    Private strMobileCode3 As String
    ' 计划拜访编号
    Private strSalesNo As String
    ' 拜访日期
    Private dtMakingDate As Date
    ' 拜访人编号
    Private strMakingPersonNo As String
    ' 审批日期
    Private dtCheckDate As Date
    ' 审批人编号
    Private strCheckPersonNo As String
    ' 审批标志
    Private lCheckFlag As Integer
    ' 完成日期
    Private dtOverDate As Date
    ' 完成人编号
    Private strOverPersonNo As String
    ' 完成标志
    Private lOverFlag As Integer
    ' 销售情况备注
    Private strNoteSale As String
    ' 新增业务备注
    Private strNoteNew As String
    ' 下次重点工作
    Private strNoteNext As String
    ' 需要协助的问题
    Private strNoteHelp As String
    ' 客户属性
    Private lSaleCompanyType As Integer
    ' 拜访类型
    Private lSaleType As Integer
    ' 拜访方式
    Private lVisitType As Integer
    ' 拜访时间
    Private dtVisitDate As Date
    ' 拜访时间
    Private strVisitTime As String
    ' 销售经费
    Private cSalesFee As Decimal
    ' 已领用金额
    Private strSubSalesNo As String
    ' 计划开始日期
    Private dtBeginDate As Date
    ' 计划开始时间
    Private strBeginTime As String
    ' 计划截止时间
    Private strOverTime As String
    ' 所属销售计划编号
    Private lSaleTaskID As Integer
    ' 工作类型
    Private lSalesType As Integer
    ' 提醒标志
    Private lRemindFlag As Integer
    ' 提醒时间
    Private dtRemindDate As Date
    ' 提醒时间
    Private strRemindTime As String
    ' 状态标志
    Private lSaleStatus As Integer

    ' 编号
    Public Property MySaleDiaryID() As Integer
        Get
            ' The ID is -1 after ClearData and after a copy. It is positive once an insert has
            ' succeeded or holds the key a load used.
            MySaleDiaryID = lMySaleDiaryID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike every other column setter, this one does not call ChangeObjStatus, so
            ' changing the ID leaves the status alone. An UPDATE issued by SaveToDB targets
            ' whatever ID is held at that moment.
            lMySaleDiaryID = Value
        End Set
    End Property
    ' 所属客户编号
    Public Property SaleBaseID() As Integer
        Get
            SaleBaseID = lSaleBaseID
        End Get
        Set(ByVal Value As Integer)
            ' Every column setter below follows this pattern: it compares first, so assigning an
            ' equal value never marks a loaded row as changed. For example, setting SaleBaseID to
            ' 5 on a row read with 5 keeps objOldSaved, while setting 6 moves it to
            ' objChangeSaved.
            If lSaleBaseID <> Value Then
                lSaleBaseID = Value
                ' ChangeObjStatus promotes only objOldSaved to objChangeSaved and leaves the other
                ' states as they are.
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 客户代码
    Public Property SaleCompanyNo() As String
        Get
            SaleCompanyNo = strSaleCompanyNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal. Assigning Nothing
            ' to an empty field is therefore not counted as a change, and the field keeps its
            ' empty string.
            If strSaleCompanyNo <> Value Then
                strSaleCompanyNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 客户名称
    Public Property SaleCompanyName() As String
        Get
            SaleCompanyName = strSaleCompanyName
        End Get
        Set(ByVal Value As String)
            If strSaleCompanyName <> Value Then
                strSaleCompanyName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 地址
    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 联系人1
    Public Property Contactor1() As String
        Get
            Contactor1 = strContactor1
        End Get
        Set(ByVal Value As String)
            If strContactor1 <> Value Then
                strContactor1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 职务1
    Public Property Actor1() As String
        Get
            Actor1 = strActor1
        End Get
        Set(ByVal Value As String)
            If strActor1 <> Value Then
                strActor1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 电话1
    Public Property Tel1() As String
        Get
            Tel1 = strTel1
        End Get
        Set(ByVal Value As String)
            If strTel1 <> Value Then
                strTel1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 传真1
    Public Property Fax1() As String
        Get
            Fax1 = strFax1
        End Get
        Set(ByVal Value As String)
            If strFax1 <> Value Then
                strFax1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 手机编号1
    Public Property MobileCode1() As String
        Get
            MobileCode1 = strMobileCode1
        End Get
        Set(ByVal Value As String)
            If strMobileCode1 <> Value Then
                strMobileCode1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 联系人2
    Public Property Contactor2() As String
        Get
            Contactor2 = strContactor2
        End Get
        Set(ByVal Value As String)
            If strContactor2 <> Value Then
                strContactor2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 职务2
    Public Property Actor2() As String
        Get
            Actor2 = strActor2
        End Get
        Set(ByVal Value As String)
            If strActor2 <> Value Then
                strActor2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 电话2
    Public Property Tel2() As String
        Get
            Tel2 = strTel2
        End Get
        Set(ByVal Value As String)
            If strTel2 <> Value Then
                strTel2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 传真2
    Public Property Fax2() As String
        Get
            Fax2 = strFax2
        End Get
        Set(ByVal Value As String)
            If strFax2 <> Value Then
                strFax2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 手机编号2
    Public Property MobileCode2() As String
        Get
            MobileCode2 = strMobileCode2
        End Get
        Set(ByVal Value As String)
            If strMobileCode2 <> Value Then
                strMobileCode2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 联系人3
    Public Property Contactor3() As String
        Get
            Contactor3 = strContactor3
        End Get
        Set(ByVal Value As String)
            If strContactor3 <> Value Then
                strContactor3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 职务3
    Public Property Actor3() As String
        Get
            Actor3 = strActor3
        End Get
        Set(ByVal Value As String)
            If strActor3 <> Value Then
                strActor3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 电话3
    Public Property Tel3() As String
        Get
            Tel3 = strTel3
        End Get
        Set(ByVal Value As String)
            If strTel3 <> Value Then
                strTel3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 传真3
    Public Property Fax3() As String
        Get
            Fax3 = strFax3
        End Get
        Set(ByVal Value As String)
            If strFax3 <> Value Then
                strFax3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 手机编号3
    Public Property MobileCode3() As String
        Get
            MobileCode3 = strMobileCode3
        End Get
        Set(ByVal Value As String)
            If strMobileCode3 <> Value Then
                strMobileCode3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 计划拜访编号
    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访日期
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' Date values compare by their full date and time, so changing only the time part
            ' still marks the row as changed.
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访人编号
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 审批日期
    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 审批人编号
    Public Property CheckPersonNo() As String
        Get
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 审批标志
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            ' Integer flags such as this one are written to SQL as bare numbers and are reset to 0
            ' by ClearData.
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 完成日期
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 完成人编号
    Public Property OverPersonNo() As String
        Get
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 完成标志
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 销售情况备注
    Public Property NoteSale() As String
        Get
            NoteSale = strNoteSale
        End Get
        Set(ByVal Value As String)
            If strNoteSale <> Value Then
                strNoteSale = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 新增业务备注
    Public Property NoteNew() As String
        Get
            NoteNew = strNoteNew
        End Get
        Set(ByVal Value As String)
            If strNoteNew <> Value Then
                strNoteNew = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 下次重点工作
    Public Property NoteNext() As String
        Get
            NoteNext = strNoteNext
        End Get
        Set(ByVal Value As String)
            If strNoteNext <> Value Then
                strNoteNext = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 需要协助的问题
    Public Property NoteHelp() As String
        Get
            NoteHelp = strNoteHelp
        End Get
        Set(ByVal Value As String)
            If strNoteHelp <> Value Then
                strNoteHelp = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 客户属性
    Public Property SaleCompanyType() As Integer
        Get
            SaleCompanyType = lSaleCompanyType
        End Get
        Set(ByVal Value As Integer)
            If lSaleCompanyType <> Value Then
                lSaleCompanyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访类型
    Public Property SaleType() As Integer
        Get
            SaleType = lSaleType
        End Get
        Set(ByVal Value As Integer)
            If lSaleType <> Value Then
                lSaleType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访方式
    Public Property VisitType() As Integer
        Get
            VisitType = lVisitType
        End Get
        Set(ByVal Value As Integer)
            If lVisitType <> Value Then
                lVisitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访时间
    Public Property VisitDate() As Date
        Get
            VisitDate = dtVisitDate
        End Get
        Set(ByVal Value As Date)
            If dtVisitDate <> Value Then
                dtVisitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 拜访时间
    Public Property VisitTime() As String
        Get
            VisitTime = strVisitTime
        End Get
        Set(ByVal Value As String)
            ' The time is kept as a separate text field next to VisitDate. Both go to their own
            ' columns, and nothing here checks the time text's format.
            If strVisitTime <> Value Then
                strVisitTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 销售经费
    Public Property SalesFee() As Decimal
        Get
            SalesFee = cSalesFee
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so assigning 12.50 to a fee of 12.5 counts as equal
            ' and the row is not marked changed.
            If cSalesFee <> Value Then
                cSalesFee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 已领用金额
    Public Property SubSalesNo() As String
        Get
            SubSalesNo = strSubSalesNo
        End Get
        Set(ByVal Value As String)
            If strSubSalesNo <> Value Then
                strSubSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 计划开始日期
    Public Property BeginDate() As Date
        Get
            BeginDate = dtBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtBeginDate <> Value Then
                dtBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 计划开始时间
    Public Property BeginTime() As String
        Get
            BeginTime = strBeginTime
        End Get
        Set(ByVal Value As String)
            If strBeginTime <> Value Then
                strBeginTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 计划截止时间
    Public Property OverTime() As String
        Get
            OverTime = strOverTime
        End Get
        Set(ByVal Value As String)
            If strOverTime <> Value Then
                strOverTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 所属销售计划编号
    Public Property SaleTaskID() As Integer
        Get
            SaleTaskID = lSaleTaskID
        End Get
        Set(ByVal Value As Integer)
            ' ClearData sets this to -1, as it does SaleBaseID, while the type and flag fields
            ' default to 0.
            If lSaleTaskID <> Value Then
                lSaleTaskID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 工作类型
    Public Property SalesType() As Integer
        Get
            SalesType = lSalesType
        End Get
        Set(ByVal Value As Integer)
            If lSalesType <> Value Then
                lSalesType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 提醒标志
    Public Property RemindFlag() As Integer
        Get
            RemindFlag = lRemindFlag
        End Get
        Set(ByVal Value As Integer)
            If lRemindFlag <> Value Then
                lRemindFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 提醒时间
    Public Property RemindDate() As Date
        Get
            RemindDate = dtRemindDate
        End Get
        Set(ByVal Value As Date)
            If dtRemindDate <> Value Then
                dtRemindDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 提醒时间
    Public Property RemindTime() As String
        Get
            RemindTime = strRemindTime
        End Get
        Set(ByVal Value As String)
            If strRemindTime <> Value Then
                strRemindTime = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ' 状态标志
    Public Property SaleStatus() As Integer
        Get
            SaleStatus = lSaleStatus
        End Get
        Set(ByVal Value As Integer)
            ' Adding a column means adding a field, a setter like this one that calls
            ' ChangeObjStatus, and matching lines in LoadDataFromDB, GetUpdateSQL, GetInsertSQL
            ' and ClearData, so that all of them stay in step.
            If lSaleStatus <> Value Then
                lSaleStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 由数据库加载相关字段值
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        ' Any run-time error in this function falls to L1, which clears the object and returns
        ' False.
        On Error GoTo L1
        Dim bOK As Boolean
        ' With no key given, the loaded ID is reused. On a cleared object that ID is -1, so the
        ' second check returns False without touching the fields or the error text.
        If lKey < 0 Then lKey = lMySaleDiaryID
        If lKey < 0 Then Return False
        bOK = False
        ' The connection is checked before any SQL runs, so a closed service fails with a message
        ' rather than with an error from the select.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB writes the fields directly rather than through the setters, so
            ' reading a row triggers no status change.
            If LoadDataFromDB(lKey) = True Then
                ' The ID is stored only after a successful read. For a key that matches no row,
                ' L1's ClearData sets the ID to -1 instead.
                lMySaleDiaryID = lKey
                bOK = True
            Else
                ' A key with no matching row reaches here with no specific message set, so the
                ' caller mostly sees just the False result.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' The status is set after the read, so a freshly loaded row starts clean, and SaveToDB on
        ' it does nothing until a setter changes a value.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objOldSaved
        Return bOK
' Every failure that reaches this point, including a missing connection, empties all fields and
' sets the ID to -1 and the status to objNoSaved. A False result from a read therefore leaves no
' partly loaded row behind.
L1:
        ClearData()
        ' The run-time description is appended after any message set before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 复制数据
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        ' The key rules match LoadFromDB: a missing key falls back to the current ID, and a
        ' negative one returns False.
        If lKey < 0 Then lKey = lMySaleDiaryID
        If lKey < 0 Then Return False
        ' Shortcut for a row that is already loaded and unedited. Its in-memory values are reused
        ' without a database read; the ID is dropped and the status flips to objNoSaved, so the
        ' next SaveToDB inserts a new row. An object in objChangeSaved skips this branch and
        ' reloads, which discards its edits.
        If lKey = lMySaleDiaryID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objOldSaved Then
            lMySaleDiaryID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
            Return True
        End If
        ' Otherwise the row is read fresh and then detached the same way, with ID -1 and status
        ' objNoSaved, so all loaded values go into a new row on the next save. On failure,
        ' LoadFromDB has already cleared the object.
        If LoadFromDB(lKey) Then
            lMySaleDiaryID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
            Return True
        Else
            Return False
        End If
    End Function

    ' 保存数据至数据库
    Public Function SaveToDB() As Boolean
        ' Errors raised by the service calls land in L1. Unlike LoadFromDB, a failed save keeps
        ' the fields, so the caller can retry it.
        On Error GoTo L1
        Dim strSQL As String
        Dim bOK As Boolean
        If G_objService.DB_IsConnect Then
            ' The status alone picks the SQL. For example, a new object whose fields were set is
            ' still objNoSaved and is inserted, while a loaded row after one setter change is
            ' objChangeSaved and is updated.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
                    strSQL = GetInsertSQL()
                    ' The returned value becomes the ID. A value of 0 or less is treated as
                    ' failure, and in that case the ID field holds that value rather than the
                    ' earlier -1.
                    lMySaleDiaryID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMySaleDiaryID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objOldSaved
                        bOK = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.objChangeSaved
                    strSQL = GetUpdateSQL()
                    ' The status returns to objOldSaved only after the service reports success. On
                    ' failure it stays objChangeSaved, so a later save repeats the update.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objOldSaved
                        bOK = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' There is nothing to write, so success is reported without touching the database.
                Case CalvoBex.SysConst.SysObjStatusConstants.objOldSaved
                    bOK = True
                ' objNewSaved, which nothing in this class assigns, and any other value set
                ' through ObjStatus end here.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bOK
L1:
        ' The fields and status are left as they were, so a failed insert or update can be
        ' repeated with the same data.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 从数据库删除
    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1
        Dim bOK As Boolean
        Dim strSQL As String
        ' With no key given, the loaded ID is used. A negative result stops with a message before
        ' any SQL runs.
        If lKey < 0 Then lKey = lMySaleDiaryID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        bOK = False
        If G_objService.DB_IsConnect Then
            ' The given key may differ from the loaded row. The object is cleared below after a
            ' successful delete only when the key is its own.
            strSQL = "Delete From MySaleDiary Where MySaleDiaryID= " & lKey
            ' The key goes into the statement as plain digits; for example, key 42 gives "Where
            ' MySaleDiaryID= 42".
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' Only deleting the object's own row changes its state. Deleting another key
                ' leaves this object loaded, with its status untouched.
                If lKey = lMySaleDiaryID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
                bOK = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bOK = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' ClearData resets every field and sets the ID to -1, so later calls to LoadFromDB or
        ' Delete without a key return False instead of touching the removed row.
        If lKey = lMySaleDiaryID Then ClearData()
        Return bOK
L1:
        ' On failure the fields stay as they were, so a failed delete of the object's own row
        ' leaves it loaded.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 由数据库加载数据
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        ' This private worker for LoadFromDB returns True only when the row exists and every field
        ' read has finished. An error in any read jumps to L0.
        On Error GoTo L0
        Dim objRs As Recordset
        ' The key is a Long, so it is concatenated as digits, giving for example "MySaleDiaryID =
        ' 42".
        objRs = G_objService.DB_ExecSelectSQL("Select * From MySaleDiary Where MySaleDiaryID = " & lKey, False)
        ' When there is no row, the recordset is closed and False is returned with all fields
        ' untouched. LoadFromDB then clears them.
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        Else
            ' The result is set to True before the fields are read. If a later read fails, L0
            ' returns False instead, and the fields read so far stay assigned until LoadFromDB
            ' clears them.
            LoadDataFromDB = True
        End If
        ' Numbers pass through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. The
        ' column names here must match the ones GetUpdateSQL and GetInsertSQL write.
        lSaleBaseID = G_objService.SB_MyVal(objRs.Fields("SaleBaseID").Value)
        strSaleCompanyNo = G_objService.SB_MyTrim(objRs.Fields("SaleCompanyNo").Value)
        strSaleCompanyName = G_objService.SB_MyTrim(objRs.Fields("SaleCompanyName").Value)
        strAddress = G_objService.SB_MyTrim(objRs.Fields("Address").Value)
        strContactor1 = G_objService.SB_MyTrim(objRs.Fields("Contactor1").Value)
        strActor1 = G_objService.SB_MyTrim(objRs.Fields("Actor1").Value)
        strTel1 = G_objService.SB_MyTrim(objRs.Fields("Tel1").Value)
        strFax1 = G_objService.SB_MyTrim(objRs.Fields("Fax1").Value)
        strMobileCode1 = G_objService.SB_MyTrim(objRs.Fields("MobileCode1").Value)
        strContactor2 = G_objService.SB_MyTrim(objRs.Fields("Contactor2").Value)
        strActor2 = G_objService.SB_MyTrim(objRs.Fields("Actor2").Value)
        strTel2 = G_objService.SB_MyTrim(objRs.Fields("Tel2").Value)
        strFax2 = G_objService.SB_MyTrim(objRs.Fields("Fax2").Value)
        strMobileCode2 = G_objService.SB_MyTrim(objRs.Fields("MobileCode2").Value)
        strContactor3 = G_objService.SB_MyTrim(objRs.Fields("Contactor3").Value)
        strActor3 = G_objService.SB_MyTrim(objRs.Fields("Actor3").Value)
        strTel3 = G_objService.SB_MyTrim(objRs.Fields("Tel3").Value)
        strFax3 = G_objService.SB_MyTrim(objRs.Fields("Fax3").Value)
        strMobileCode3 = G_objService.SB_MyTrim(objRs.Fields("MobileCode3").Value)
        strSalesNo = G_objService.SB_MyTrim(objRs.Fields("SalesNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        dtCheckDate = G_objService.DB_MyDate(objRs.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(objRs.Fields("CheckPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(objRs.Fields("CheckFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objRs.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRs.Fields("OverPersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(objRs.Fields("OverFlag").Value)
        strNoteSale = G_objService.SB_MyTrim(objRs.Fields("NoteSale").Value)
        strNoteNew = G_objService.SB_MyTrim(objRs.Fields("NoteNew").Value)
        strNoteNext = G_objService.SB_MyTrim(objRs.Fields("NoteNext").Value)
        strNoteHelp = G_objService.SB_MyTrim(objRs.Fields("NoteHelp").Value)
        lSaleCompanyType = G_objService.SB_MyVal(objRs.Fields("SaleCompanyType").Value)
        lSaleType = G_objService.SB_MyVal(objRs.Fields("SaleType").Value)
        lVisitType = G_objService.SB_MyVal(objRs.Fields("VisitType").Value)
        dtVisitDate = G_objService.DB_MyDate(objRs.Fields("VisitDate").Value)
        strVisitTime = G_objService.SB_MyTrim(objRs.Fields("VisitTime").Value)
        ' SalesFee goes through the same SB_MyVal as the Integer columns and is converted to
        ' Decimal when assigned.
        cSalesFee = G_objService.SB_MyVal(objRs.Fields("SalesFee").Value)
        strSubSalesNo = G_objService.SB_MyTrim(objRs.Fields("SubSalesNo").Value)
        dtBeginDate = G_objService.DB_MyDate(objRs.Fields("BeginDate").Value)
        strBeginTime = G_objService.SB_MyTrim(objRs.Fields("BeginTime").Value)
        strOverTime = G_objService.SB_MyTrim(objRs.Fields("OverTime").Value)
        lSaleTaskID = G_objService.SB_MyVal(objRs.Fields("SaleTaskID").Value)
        lSalesType = G_objService.SB_MyVal(objRs.Fields("SalesType").Value)
        lRemindFlag = G_objService.SB_MyVal(objRs.Fields("RemindFlag").Value)
        dtRemindDate = G_objService.DB_MyDate(objRs.Fields("RemindDate").Value)
        strRemindTime = G_objService.SB_MyTrim(objRs.Fields("RemindTime").Value)
        lSaleStatus = G_objService.SB_MyVal(objRs.Fields("SaleStatus").Value)
        ' The recordset is closed here on the success path. The error path below closes it only if
        ' it is still open.
        objRs.Close()

        Exit Function
L0:
        ' objRs is Nothing when the select itself failed, so that is checked before its State is
        ' read.
        If Not objRs Is Nothing AndAlso objRs.State = ObjectStateEnum.adStateOpen Then objRs.Close()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ' 得到更新SQL更新字符串
    Private Function GetUpdateSQL() As String
        ' One UPDATE writes every column, not only the changed ones, so a save overwrites the
        ' whole row with the values held in memory.
        Dim strTmp As String
        strTmp = "Update MySaleDiary Set "
        strTmp = strTmp & "SaleBaseID=" & lSaleBaseID & ","                  ' 所属客户编号
        ' Text values pass through SB_FormatSQLString and are then wrapped in single quotes.
        ' Numeric columns are concatenated bare; for example, CheckFlag 1 gives "CheckFlag=1,".
        strTmp = strTmp & "SaleCompanyNo='" & G_objService.SB_FormatSQLString(strSaleCompanyNo) & "'," ' 客户代码
        strTmp = strTmp & "SaleCompanyName='" & G_objService.SB_FormatSQLString(strSaleCompanyName) & "'," ' 客户名称
        strTmp = strTmp & "Address='" & G_objService.SB_FormatSQLString(strAddress) & "'," ' 地址
        strTmp = strTmp & "Contactor1='" & G_objService.SB_FormatSQLString(strContactor1) & "'," ' 联系人1
        strTmp = strTmp & "Actor1='" & G_objService.SB_FormatSQLString(strActor1) & "'," ' 职务1
        strTmp = strTmp & "Tel1='" & G_objService.SB_FormatSQLString(strTel1) & "'," ' 电话1
        strTmp = strTmp & "Fax1='" & G_objService.SB_FormatSQLString(strFax1) & "'," ' 传真1
        strTmp = strTmp & "MobileCode1='" & G_objService.SB_FormatSQLString(strMobileCode1) & "'," ' 手机编号1
        strTmp = strTmp & "Contactor2='" & G_objService.SB_FormatSQLString(strContactor2) & "'," ' 联系人2
        strTmp = strTmp & "Actor2='" & G_objService.SB_FormatSQLString(strActor2) & "'," ' 职务2
        strTmp = strTmp & "Tel2='" & G_objService.SB_FormatSQLString(strTel2) & "'," ' 电话2
        strTmp = strTmp & "Fax2='" & G_objService.SB_FormatSQLString(strFax2) & "'," ' 传真2
        strTmp = strTmp & "MobileCode2='" & G_objService.SB_FormatSQLString(strMobileCode2) & "'," ' 手机编号2
        strTmp = strTmp & "Contactor3='" & G_objService.SB_FormatSQLString(strContactor3) & "'," ' 联系人3
        strTmp = strTmp & "Actor3='" & G_objService.SB_FormatSQLString(strActor3) & "'," ' 职务3
        strTmp = strTmp & "Tel3='" & G_objService.SB_FormatSQLString(strTel3) & "'," ' 电话3
        strTmp = strTmp & "Fax3='" & G_objService.SB_FormatSQLString(strFax3) & "'," ' 传真3
        strTmp = strTmp & "MobileCode3='" & G_objService.SB_FormatSQLString(strMobileCode3) & "'," ' 手机编号3
        strTmp = strTmp & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "'," ' 计划拜访编号
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form. A cleared date becomes
        ' '1900-01-01 00:00:00' rather than NULL.
        strTmp = strTmp & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 拜访日期
        strTmp = strTmp & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'," ' 拜访人编号
        strTmp = strTmp & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 审批日期
        strTmp = strTmp & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "'," ' 审批人编号
        strTmp = strTmp & "CheckFlag=" & lCheckFlag & ","                  ' 审批标志
        strTmp = strTmp & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 完成日期
        strTmp = strTmp & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'," ' 完成人编号
        strTmp = strTmp & "OverFlag=" & lOverFlag & ","                  ' 完成标志
        strTmp = strTmp & "NoteSale='" & G_objService.SB_FormatSQLString(strNoteSale) & "'," ' 销售情况备注
        strTmp = strTmp & "NoteNew='" & G_objService.SB_FormatSQLString(strNoteNew) & "'," ' 新增业务备注
        strTmp = strTmp & "NoteNext='" & G_objService.SB_FormatSQLString(strNoteNext) & "'," ' 下次重点工作
        strTmp = strTmp & "NoteHelp='" & G_objService.SB_FormatSQLString(strNoteHelp) & "'," ' 需要协助的问题
        strTmp = strTmp & "SaleCompanyType=" & lSaleCompanyType & ","      ' 客户属性
        strTmp = strTmp & "SaleType=" & lSaleType & ","                  ' 拜访类型
        strTmp = strTmp & "VisitType=" & lVisitType & ","                ' 拜访方式
        strTmp = strTmp & "VisitDate='" & Format(dtVisitDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 拜访时间
        strTmp = strTmp & "VisitTime='" & G_objService.SB_FormatSQLString(strVisitTime) & "'," ' 拜访时间
        strTmp = strTmp & "SalesFee=" & cSalesFee & ","                  ' 销售经费
        strTmp = strTmp & "SubSalesNo='" & G_objService.SB_FormatSQLString(strSubSalesNo) & "'," ' 已领用金额
        strTmp = strTmp & "BeginDate='" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 计划开始日期
        strTmp = strTmp & "BeginTime='" & G_objService.SB_FormatSQLString(strBeginTime) & "'," ' 计划开始时间
        strTmp = strTmp & "OverTime='" & G_objService.SB_FormatSQLString(strOverTime) & "'," ' 计划截止时间
        strTmp = strTmp & "SaleTaskID=" & lSaleTaskID & ","                ' 所属销售计划编号
        strTmp = strTmp & "SalesType=" & lSalesType & ","                  ' 工作类型
        strTmp = strTmp & "RemindFlag=" & lRemindFlag & ","                ' 提醒标志
        strTmp = strTmp & "RemindDate='" & Format(dtRemindDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 提醒时间
        strTmp = strTmp & "RemindTime='" & G_objService.SB_FormatSQLString(strRemindTime) & "'," ' 提醒时间
        ' The last assignment has no trailing comma, because the WHERE clause follows directly.
        strTmp = strTmp & "SaleStatus=" & lSaleStatus & ""                 ' 状态标志
        ' The statement targets the ID held now. MySaleDiaryID is not in the SET list, so an
        ' update never changes the key column.
        strTmp = strTmp & " Where MySaleDiaryID=" & lMySaleDiaryID
        Return strTmp
    End Function

    ' 得到插入SQL更新字符串
    Private Function GetInsertSQL() As String
        ' The column list and the value list are built in two passes and must keep the same order
        ' and count. MySaleDiaryID is left out; SaveToDB takes the new ID from DB_GetInsertID
        ' instead.
        Dim strTmp As String
        strTmp = "Insert Into MySaleDiary ("
        strTmp = strTmp & "SaleBaseID,"                  ' 所属客户编号
        strTmp = strTmp & "SaleCompanyNo,"               ' 客户代码
        strTmp = strTmp & "SaleCompanyName,"             ' 客户名称
        strTmp = strTmp & "Address,"                     ' 地址
        strTmp = strTmp & "Contactor1,"                  ' 联系人1
        strTmp = strTmp & "Actor1,"                      ' 职务1
        strTmp = strTmp & "Tel1,"                        ' 电话1
        strTmp = strTmp & "Fax1,"                        ' 传真1
        strTmp = strTmp & "MobileCode1,"                 ' 手机编号1
        strTmp = strTmp & "Contactor2,"                  ' 联系人2
        strTmp = strTmp & "Actor2,"                      ' 职务2
        strTmp = strTmp & "Tel2,"                        ' 电话2
        strTmp = strTmp & "Fax2,"                        ' 传真2
        strTmp = strTmp & "MobileCode2,"                 ' 手机编号2
        strTmp = strTmp & "Contactor3,"                  ' 联系人3
        strTmp = strTmp & "Actor3,"                      ' 职务3
        strTmp = strTmp & "Tel3,"                        ' 电话3
        strTmp = strTmp & "Fax3,"                        ' 传真3
        strTmp = strTmp & "MobileCode3,"                 ' 手机编号3
        strTmp = strTmp & "SalesNo,"                     ' 计划拜访编号
        strTmp = strTmp & "MakingDate,"                  ' 拜访日期
        strTmp = strTmp & "MakingPersonNo,"              ' 拜访人编号
        strTmp = strTmp & "CheckDate,"                   ' 审批日期
        strTmp = strTmp & "CheckPersonNo,"               ' 审批人编号
        strTmp = strTmp & "CheckFlag,"                   ' 审批标志
        strTmp = strTmp & "OverDate,"                    ' 完成日期
        strTmp = strTmp & "OverPersonNo,"                ' 完成人编号
        strTmp = strTmp & "OverFlag,"                    ' 完成标志
        strTmp = strTmp & "NoteSale,"                    ' 销售情况备注
        strTmp = strTmp & "NoteNew,"                     ' 新增业务备注
        strTmp = strTmp & "NoteNext,"                    ' 下次重点工作
        strTmp = strTmp & "NoteHelp,"                    ' 需要协助的问题
        strTmp = strTmp & "SaleCompanyType,"             ' 客户属性
        strTmp = strTmp & "SaleType,"                    ' 拜访类型
        strTmp = strTmp & "VisitType,"                   ' 拜访方式
        strTmp = strTmp & "VisitDate,"                   ' 拜访时间
        strTmp = strTmp & "VisitTime,"                   ' 拜访时间
        strTmp = strTmp & "SalesFee,"                    ' 销售经费
        strTmp = strTmp & "SubSalesNo,"                  ' 已领用金额
        strTmp = strTmp & "BeginDate,"                   ' 计划开始日期
        strTmp = strTmp & "BeginTime,"                   ' 计划开始时间
        strTmp = strTmp & "OverTime,"                    ' 计划截止时间
        strTmp = strTmp & "SaleTaskID,"                  ' 所属销售计划编号
        strTmp = strTmp & "SalesType,"                   ' 工作类型
        strTmp = strTmp & "RemindFlag,"                  ' 提醒标志
        strTmp = strTmp & "RemindDate,"                  ' 提醒时间
        strTmp = strTmp & "RemindTime,"                  ' 提醒时间
        strTmp = strTmp & "SaleStatus"                   ' 状态标志
        ' The values follow in exactly the order of the names above, with the same quoting rules
        ' as GetUpdateSQL.
        strTmp = strTmp & ") Values("
        strTmp = strTmp & lSaleBaseID & ","                  ' 所属客户编号
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strSaleCompanyNo) & "'," ' 客户代码
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strSaleCompanyName) & "'," ' 客户名称
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strAddress) & "'," ' 地址
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strContactor1) & "'," ' 联系人1
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strActor1) & "'," ' 职务1
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strTel1) & "'," ' 电话1
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFax1) & "'," ' 传真1
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMobileCode1) & "'," ' 手机编号1
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strContactor2) & "'," ' 联系人2
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strActor2) & "'," ' 职务2
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strTel2) & "'," ' 电话2
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFax2) & "'," ' 传真2
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMobileCode2) & "'," ' 手机编号2
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strContactor3) & "'," ' 联系人3
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strActor3) & "'," ' 职务3
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strTel3) & "'," ' 电话3
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFax3) & "'," ' 传真3
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMobileCode3) & "'," ' 手机编号3
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "'," ' 计划拜访编号
        strTmp = strTmp & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 拜访日期
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "'," ' 拜访人编号
        strTmp = strTmp & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 审批日期
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "'," ' 审批人编号
        strTmp = strTmp & lCheckFlag & ","                  ' 审批标志
        strTmp = strTmp & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 完成日期
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "'," ' 完成人编号
        strTmp = strTmp & lOverFlag & ","                  ' 完成标志
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNoteSale) & "'," ' 销售情况备注
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNoteNew) & "'," ' 新增业务备注
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNoteNext) & "'," ' 下次重点工作
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNoteHelp) & "'," ' 需要协助的问题
        strTmp = strTmp & lSaleCompanyType & ","      ' 客户属性
        strTmp = strTmp & lSaleType & ","                  ' 拜访类型
        strTmp = strTmp & lVisitType & ","                ' 拜访方式
        strTmp = strTmp & "'" & Format(dtVisitDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 拜访时间
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strVisitTime) & "'," ' 拜访时间
        strTmp = strTmp & cSalesFee & ","                  ' 销售经费
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strSubSalesNo) & "'," ' 已领用金额
        strTmp = strTmp & "'" & Format(dtBeginDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 计划开始日期
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strBeginTime) & "'," ' 计划开始时间
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strOverTime) & "'," ' 计划截止时间
        strTmp = strTmp & lSaleTaskID & ","                ' 所属销售计划编号
        strTmp = strTmp & lSalesType & ","                  ' 工作类型
        strTmp = strTmp & lRemindFlag & ","                ' 提醒标志
        strTmp = strTmp & "'" & Format(dtRemindDate, "yyyy-MM-dd HH:mm:ss") & "'," ' 提醒时间
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strRemindTime) & "'," ' 提醒时间
        strTmp = strTmp & lSaleStatus & ""                 ' 状态标志
        ' For a cleared object, the values start with -1 for SaleBaseID and use empty quoted
        ' strings for text and '1900-01-01 00:00:00' for dates. They end with 0 for SaleStatus.
        strTmp = strTmp & ")"
        Return strTmp
    End Function

    ' 清除数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' The fields are written directly rather than through the setters, so clearing never
        ' triggers ChangeObjStatus and always leaves the status objNoSaved, ready for an insert.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
        ' -1 is the "no row" value that LoadFromDB, CopyFromDB and Delete test for when called
        ' without a key.
        lMySaleDiaryID = -1 ' 编号
        lSaleBaseID = -1 ' 所属客户编号
        strSaleCompanyNo = "" ' 客户代码
        strSaleCompanyName = "" ' 客户名称
        strAddress = "" ' 地址
        strContactor1 = "" ' 联系人1
        strActor1 = "" ' 职务1
        strTel1 = "" ' 电话1
        strFax1 = "" ' 传真1
        strMobileCode1 = "" ' 手机编号1
        strContactor2 = "" ' 联系人2
        strActor2 = "" ' 职务2
        strTel2 = "" ' 电话2
        strFax2 = "" ' 传真2
        strMobileCode2 = "" ' 手机编号2
        strContactor3 = "" ' 联系人3
        strActor3 = "" ' 职务3
        strTel3 = "" ' 电话3
        strFax3 = "" ' 传真3
        strMobileCode3 = "" ' 手机编号3
        strSalesNo = "" ' 计划拜访编号
        ' The string is converted to a Date at run time. The same 1900-01-01 midnight value is
        ' used for all six date fields.
        dtMakingDate = "1900-01-01" ' 拜访日期
        strMakingPersonNo = "" ' 拜访人编号
        dtCheckDate = "1900-01-01" ' 审批日期
        strCheckPersonNo = "" ' 审批人编号
        lCheckFlag = 0 ' 审批标志
        dtOverDate = "1900-01-01" ' 完成日期
        strOverPersonNo = "" ' 完成人编号
        lOverFlag = 0 ' 完成标志
        strNoteSale = "" ' 销售情况备注
        strNoteNew = "" ' 新增业务备注
        strNoteNext = "" ' 下次重点工作
        strNoteHelp = "" ' 需要协助的问题
        lSaleCompanyType = 0 ' 客户属性
        lSaleType = 0 ' 拜访类型
        lVisitType = 0 ' 拜访方式
        dtVisitDate = "1900-01-01" ' 拜访时间
        strVisitTime = "" ' 拜访时间
        cSalesFee = 0 ' 销售经费
        strSubSalesNo = "" ' 已领用金额
        dtBeginDate = "1900-01-01" ' 计划开始日期
        strBeginTime = "" ' 计划开始时间
        strOverTime = "" ' 计划截止时间
        ' SaleTaskID shares SaleBaseID's -1 default, while the flags, types and the fee are reset
        ' to 0.
        lSaleTaskID = -1 ' 所属销售计划编号
        lSalesType = 0 ' 工作类型
        lRemindFlag = 0 ' 提醒标志
        dtRemindDate = "1900-01-01" ' 提醒时间
        strRemindTime = "" ' 提醒时间
        lSaleStatus = 0 ' 状态标志
    End Sub

    ' 设置缺省值   
    Private Sub SetDefaultNew()
        ' The constructor's defaults are exactly what ClearData produces, so a new object and a
        ' cleared one are indistinguishable.
        ClearData()
    End Sub

    ' 修改保存对象状态
    Private Sub ChangeObjStatus()
        ' Only objOldSaved moves, to objChangeSaved. objNoSaved stays so that an unsaved object is
        ' still inserted, objChangeSaved is already pending, and objNewSaved is left as it is.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.objNoSaved
            Case CalvoBex.SysConst.SysObjStatusConstants.objChangeSaved
            Case CalvoBex.SysConst.SysObjStatusConstants.objOldSaved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.objChangeSaved
            Case CalvoBex.SysConst.SysObjStatusConstants.objNewSaved
        End Select
    End Sub
#End Region
End Class
