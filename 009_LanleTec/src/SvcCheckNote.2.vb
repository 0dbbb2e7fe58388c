' Holds one row of the SvcCheckNote table in memory and moves it to and from the database through
' the shared G_objService channel. SetService installs that channel, and every load, save and
' delete then uses it. Each property setter marks the object dirty only when the value really
' changes, and lObjStatus then picks what SaveToDB does: Created inserts via GetInsertSQL, Changed
' updates via GetUpdateSQL, Loaded does nothing. LoadFromDB and Delete read the row through
' LoadDataFromDB, and ClearData resets every field to default values at construction and after
' failed loads or deletes. CopyFromDB loads a row and then turns it back into Created with ID -1,
' so the next save writes a new row.
Option Strict Off
Option Explicit On
Imports System.DateTime
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' The object moves between Created (new or cleared), Loaded (matches its database row) and Changed
''' (edited since the last load or save); in any other state, such as Released, SaveToDB refuses to
''' write.
''' </summary>
Public Class SvcCheckNote
    Inherits SysBaseCargo

    ''' <summary>
    ''' Only the load, save, copy, delete and clear methods, ChangeObjStatus and the public
    ''' ObjStatus setter move this value; SaveToDB reads it to choose insert, update or no database
    ''' call.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths append to this text instead of replacing it, and no method here resets it, so
    ''' after several failed calls it holds all their messages in order.
    ''' </summary>
    Private strErrorMsg As String
    '   ' 点验单
    Private lCheckNoteID As Integer
    ''' <summary>
    ''' The 32 fields from here through lInnerType match the table columns one to one;
    ''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData each list all of them in this same
    ''' order, so a new column means changing all four plus adding a property.
    ''' </summary>
    Private strCheckNoteFlowCode As String
    Private strCheckNoteCode As String
    Private lCheckNoteType As Integer
    Private strDepartmentNo As String
    Private strSectionNo As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strCheckObjectNo As String
    Private strCheckContact As String
    Private strCheckContactTel As String
    Private strCheckContactEmail As String
    Private lCheckStatus As Integer
    Private strCheckNote As String
    Private lCheckOverFlag As Integer
    Private dtCheckOverDate As Date
    Private strCheckOverPersonNo As String
    Private lChkCurrType As Integer
    Private cChkExchRate As Decimal
    Private lChkCdtDbtType As Integer
    Private cChkTotalAmount As Decimal
    Private cChkTotalDebitRMB As Decimal
    Private cChkTotalCreditRMB As Decimal
    Private lAirSeaType As Integer
    Private lImExType As Integer
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lStatementType As Integer
    Private dtStatementDate As Date
    Private lCheckSubmitFlag As Integer
    Private dtCheckSubmitDate As Date
    Private strCheckSubmitPersonNo As String
    Private lInnerType As Integer

    ' Init
    '*********************************************************************
    '*********************************************************************
    Public Sub New()
        ' Every new instance therefore starts in the Created state with ID -1 and default field
        ' values, so saving it without a load inserts a new row.
        Call SetDefaultNew()
    End Sub

    ' F 0. Service
    '*********************************************************************
    '*********************************************************************
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        '   设置数据服务通道。
        '	返回值：
        '		False - 没有数据库联结。
        If (objSvc.DB_IsConnect) Then
            ' Only a connected channel is accepted. When DB_IsConnect is false, the G_objService
            ' already installed stays in place and the caller gets False; LoadFromDB, SaveToDB and
            ' Delete all call through this channel, so it has to be set before them.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    ' Property 1. 对象状态
    '*********************************************************************
    '*********************************************************************
    '  Title:       ObjStatus 标题
    '  Options:     R--
    '*********************************************************************
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ' 对象状态
            '   SysObjStatus_Created
            '   SysObjStatus_Loaded
            '   SysObjStatus_Changed
            '   SysObjStatus_Released
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            ' This setter lets a caller force any state without touching the data; for example,
            ' setting Created on a loaded object makes the next SaveToDB insert a second row
            ' instead of updating the first.
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    ' P: 2. ErrorMessage 错误信息
    '*********************************************************************
    '*********************************************************************
    '  Title:       ErrorMessage 错误信息
    ' 对象中差生的最后一个错误
    ' 建议：对于各种标准错误，能在服务对象、数据对象、系统对象内
    '       定义的，在这些对象中定义（如没有联结...），其他的
    '       服务对象和数据对象只传递这些错误。
    '  Options:     R--
    '*********************************************************************
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' The returned text can mix a message set by a method with whatever ErrorToString
            ' added for the runtime error current at the failure.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ' P: 3. CheckNoteID 点验单
    '*********************************************************************
    '*********************************************************************
    Public Property CheckNoteID() As Integer
        Get
            CheckNoteID = lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, assigning the ID does not call ChangeObjStatus. A Loaded
            ' object pointed at another key stays Loaded and SaveToDB does nothing; a Changed one
            ' then sends its UPDATE to the new key.
            lCheckNoteID = Value
        End Set
    End Property

    ' P: 4. CheckNoteFlowCode 点验单流水
    '*********************************************************************
    '*********************************************************************
    Public Property CheckNoteFlowCode() As String
        Get
            CheckNoteFlowCode = strCheckNoteFlowCode
        End Get
        Set(ByVal Value As String)
            ' String setters compare before assigning, so writing back an equal value leaves a
            ' Loaded object Loaded and SaveToDB skips the round trip; VB string comparison treats
            ' Nothing and "" as equal, so swapping one for the other does not mark a change
            ' either.
            If strCheckNoteFlowCode <> Value Then
                strCheckNoteFlowCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 5. CheckNoteCode 点验单
    '*********************************************************************
    '*********************************************************************
    Public Property CheckNoteCode() As String
        Get
            CheckNoteCode = strCheckNoteCode
        End Get
        Set(ByVal Value As String)
            If strCheckNoteCode <> Value Then
                strCheckNoteCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 6. CheckNoteType 点验单类型
    '*********************************************************************
    '*********************************************************************
    Public Property CheckNoteType() As Integer
        Get
            CheckNoteType = lCheckNoteType
        End Get
        Set(ByVal Value As Integer)
            ' Integer codes hold -1 after ClearData; any real change, including to 0, goes through
            ' ChangeObjStatus and so turns a Loaded object into Changed.
            If lCheckNoteType <> Value Then
                lCheckNoteType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 7. DepartmentNo 销售部
    '*********************************************************************
    '*********************************************************************
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 8. SectionNo 销售科
    '*********************************************************************
    '*********************************************************************
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 9. MakingDate 制单日期
    '*********************************************************************
    '*********************************************************************
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            ' DateTime.Compare returns -1, 0 or 1, and with Option Strict Off the If treats any
            ' nonzero result as True. The field is therefore assigned and marked changed exactly
            ' when the dates differ: an earlier stored date against a later new one gives -1,
            ' which counts as True.
            If DateTime.Compare(dtMakingDate, Value) Then
                dtMakingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 10. MakingPersonNo 制单人
    '*********************************************************************
    '*********************************************************************
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 11. CheckObjectNo 被检单位
    '*********************************************************************
    '*********************************************************************
    Public Property CheckObjectNo() As String
        Get
            CheckObjectNo = strCheckObjectNo
        End Get
        Set(ByVal Value As String)
            If strCheckObjectNo <> Value Then
                strCheckObjectNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 12. CheckContact 被检单位联系人
    '*********************************************************************
    '*********************************************************************
    Public Property CheckContact() As String
        Get
            CheckContact = strCheckContact
        End Get
        Set(ByVal Value As String)
            If strCheckContact <> Value Then
                strCheckContact = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 13. CheckContactTel 联系人电话
    '*********************************************************************
    '*********************************************************************
    Public Property CheckContactTel() As String
        Get
            CheckContactTel = strCheckContactTel
        End Get
        Set(ByVal Value As String)
            If strCheckContactTel <> Value Then
                strCheckContactTel = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 14. CheckContactEmail 联系人电邮
    '*********************************************************************
    '*********************************************************************
    Public Property CheckContactEmail() As String
        Get
            CheckContactEmail = strCheckContactEmail
        End Get
        Set(ByVal Value As String)
            If strCheckContactEmail <> Value Then
                strCheckContactEmail = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 15. CheckStatus 点验状态
    '*********************************************************************
    '*********************************************************************
    Public Property CheckStatus() As Integer
        Get
            CheckStatus = lCheckStatus
        End Get
        Set(ByVal Value As Integer)
            If lCheckStatus <> Value Then
                lCheckStatus = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 16. CheckNote 点验备注
    '*********************************************************************
    '*********************************************************************
    Public Property CheckNote() As String
        Get
            CheckNote = strCheckNote
        End Get
        Set(ByVal Value As String)
            If strCheckNote <> Value Then
                strCheckNote = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 17. CheckOverFlag 点验完成标志
    '*********************************************************************
    '*********************************************************************
    Public Property CheckOverFlag() As Integer
        Get
            CheckOverFlag = lCheckOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckOverFlag <> Value Then
                lCheckOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 18. CheckOverDate 点验完成日期
    '*********************************************************************
    '*********************************************************************
    Public Property CheckOverDate() As Date
        Get
            CheckOverDate = dtCheckOverDate
        End Get
        Set(ByVal Value As Date)
            If DateTime.Compare(dtCheckOverDate, Value) Then
                dtCheckOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 19. CheckOverPersonNo 点验完成人
    '*********************************************************************
    '*********************************************************************
    Public Property CheckOverPersonNo() As String
        Get
            CheckOverPersonNo = strCheckOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckOverPersonNo <> Value Then
                strCheckOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 20. ChkCurrType 点验币种
    '*********************************************************************
    '*********************************************************************
    Public Property ChkCurrType() As Integer
        Get
            ChkCurrType = lChkCurrType
        End Get
        Set(ByVal Value As Integer)
            If lChkCurrType <> Value Then
                lChkCurrType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 21. ChkExchRate 点验汇率
    '*********************************************************************
    '*********************************************************************
    Public Property ChkExchRate() As Decimal
        Get
            ChkExchRate = cChkExchRate
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison is by value, so 1.50 and 1.5 count as equal and assigning one
            ' over the other does not mark the object changed.
            If cChkExchRate <> Value Then
                cChkExchRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 22. ChkCdtDbtType 点验借贷方向
    '*********************************************************************
    '*********************************************************************
    Public Property ChkCdtDbtType() As Integer
        Get
            ChkCdtDbtType = lChkCdtDbtType
        End Get
        Set(ByVal Value As Integer)
            If lChkCdtDbtType <> Value Then
                lChkCdtDbtType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 23. ChkTotalAmount 点验总金额
    '*********************************************************************
    '*********************************************************************
    Public Property ChkTotalAmount() As Decimal
        Get
            ChkTotalAmount = cChkTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            If cChkTotalAmount <> Value Then
                cChkTotalAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 24. ChkTotalDebitRMB 借方点验人民币金额
    '*********************************************************************
    '*********************************************************************
    Public Property ChkTotalDebitRMB() As Decimal
        Get
            ChkTotalDebitRMB = cChkTotalDebitRMB
        End Get
        Set(ByVal Value As Decimal)
            If cChkTotalDebitRMB <> Value Then
                cChkTotalDebitRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 25. ChkTotalCreditRMB 贷方点验人民币金额
    '*********************************************************************
    '*********************************************************************
    Public Property ChkTotalCreditRMB() As Decimal
        Get
            ChkTotalCreditRMB = cChkTotalCreditRMB
        End Get
        Set(ByVal Value As Decimal)
            If cChkTotalCreditRMB <> Value Then
                cChkTotalCreditRMB = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 26. AirSeaType 空海类型
    '*********************************************************************
    '*********************************************************************
    Public Property AirSeaType() As Integer
        Get
            AirSeaType = lAirSeaType
        End Get
        Set(ByVal Value As Integer)
            If lAirSeaType <> Value Then
                lAirSeaType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 27. ImExType 进出类型
    '*********************************************************************
    '*********************************************************************
    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal Value As Integer)
            If lImExType <> Value Then
                lImExType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 28. LatestDate 最近更新日期
    '*********************************************************************
    '*********************************************************************
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
        End Get
        Set(ByVal Value As Date)
            ' LatestDate is stored as given; nothing in this class stamps it during a save, so it
            ' only changes when a caller assigns it before SaveToDB.
            If DateTime.Compare(dtLatestDate, Value) Then
                dtLatestDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 29. LatestPersonNo 最近更新人
    '*********************************************************************
    '*********************************************************************
    Public Property LatestPersonNo() As String
        Get
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 30. StatementType 结算单位类别
    '*********************************************************************
    '*********************************************************************
    Public Property StatementType() As Integer
        Get
            StatementType = lStatementType
        End Get
        Set(ByVal Value As Integer)
            If lStatementType <> Value Then
                lStatementType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 31. StatementDate 结算日期
    '*********************************************************************
    '*********************************************************************
    Public Property StatementDate() As Date
        Get
            StatementDate = dtStatementDate
        End Get
        Set(ByVal Value As Date)
            If DateTime.Compare(dtStatementDate, Value) Then
                dtStatementDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 32. CheckSubmitFlag 点验提交标志
    '*********************************************************************
    '*********************************************************************
    Public Property CheckSubmitFlag() As Integer
        Get
            CheckSubmitFlag = lCheckSubmitFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckSubmitFlag <> Value Then
                lCheckSubmitFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 34. CheckSubmitDate 提交日期
    '*********************************************************************
    '*********************************************************************
    Public Property CheckSubmitDate() As Date
        Get
            CheckSubmitDate = dtCheckSubmitDate
        End Get
        Set(ByVal Value As Date)
            If DateTime.Compare(dtCheckSubmitDate, Value) Then
                dtCheckSubmitDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 35. CheckSubmitPersonNo 提交人
    '*********************************************************************
    '*********************************************************************
    Public Property CheckSubmitPersonNo() As String
        Get
            CheckSubmitPersonNo = strCheckSubmitPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckSubmitPersonNo <> Value Then
                strCheckSubmitPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' P: 36. InnerType 内销类型
    '*********************************************************************
    '*********************************************************************
    Public Property InnerType() As Integer
        Get
            InnerType = lInnerType
        End Get
        Set(ByVal Value As Integer)
            If lInnerType <> Value Then
                lInnerType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property


    ' F: 1. LoadFromDB 从数据库加载
    '*********************************************************************
    '*********************************************************************
    '  Title:       LoadFromDB 标题
    '  Parameters:
    '      Key  - Description
    '  Returns:     Boolean
    '  Description: 说明
    '*********************************************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error, including one raised inside the service calls, goes to L1, which
        ' wipes the object.
        On Error GoTo L1

        ' A negative argument, the default, means this object's own ID is used as the key.
        If lKey < 0 Then
            lKey = lCheckNoteID
        End If
        ' If the key is still negative (cleared or never saved object), the function exits with
        ' its default False, with the data untouched and no message set.
        If lKey < 0 Then
            ' Assert Info !!!
            Exit Function
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills the fields directly, bypassing the setters, so no Changed state
            ' arises; only after it succeeds does the ID take the key. LoadFromDB(42) on success
            ' leaves ID 42 and state Loaded.
            If (LoadDataFromDB(lKey)) Then
                lCheckNoteID = lKey
                LoadFromDB = True
            Else
                ' A missing row and a read error both end at L1; for a missing row LoadDataFromDB
                ' sets no message, so only ErrorToString's text is appended.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' The state becomes Loaded only on success; that is what lets a later SaveToDB skip
        ' unchanged data and CopyFromDB take its shortcut.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Loaded
        Exit Function

        '   !!!2. x!!! 错误处理
L1:
        ' A failed load never leaves half-filled data: ClearData resets every field, sets the ID
        ' to -1 and the state to Created, so whatever the object held before the call is gone too.
        Call ClearData()
        ' ErrorToString with no argument reports the error currently held in Err, appended after
        ' any message set just before the jump.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ' F: 2. CopyFromDB 从数据库加载覆盖
    '*********************************************************************
    '*********************************************************************
    '  Title:       CopyFromDB 标题
    '  Parameters:
    '       Key - Description
    '  Returns:     Boolean
    '  Description: 说明
    '*********************************************************************
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        Dim bResult As Boolean
        bResult = (lKey < 0)
        ' A negative key falls back to the object's own ID as in LoadFromDB; if it is still
        ' negative, L0 returns False with no message and the object unchanged.
        If bResult Then lKey = Me.lCheckNoteID
        bResult = (lKey < 0)
        If bResult Then
            GoTo L0
        End If

        ' The key may be this object's own row with nothing edited since loading. Then the fields
        ' already hold that row, so there is no second read; as on the reload path, the ID drops to
        ' -1 and the state turns to Created. In the Changed state this test fails, and the reload
        ' below discards the in-memory edits.
        bResult = ((lKey = lCheckNoteID) And (lObjStatus = SysObjStatusConstants.SysObjStatus_Loaded))
        If bResult Then
            lCheckNoteID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_Created
            CopyFromDB = True
            Exit Function
        End If

        ' LoadFromDB replaces all fields with the stored row and sets ID and state; the next two
        ' lines detach it. CopyFromDB(42) on an object holding row 7 reads row 42, then sets ID -1
        ' and Created, so SaveToDB inserts a copy of 42 under a new key while rows 7 and 42 stay
        ' as they were.
        bResult = LoadFromDB(lKey)
        If (bResult) Then
            lCheckNoteID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_Created
            CopyFromDB = True
        Else
            ' By the time this jump runs, LoadFromDB has already cleared the object, so the caller
            ' gets False and an empty Created object rather than its previous data.
            GoTo L0
        End If

        Exit Function

L0:
        CopyFromDB = False
        Exit Function

    End Function

    ' F: 3. SaveToDB 更新到数据库
    '*********************************************************************
    '*********************************************************************
    '  Title:       SaveToDB 标题
    '  Returns:     Boolean
    '  Description: 说明
    '*********************************************************************
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        ' Runtime errors go to L1, which only appends the message. Unlike LoadFromDB, the fields
        ' and state are kept, so the caller can retry the same save.
        On Error GoTo L1

        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_Created
                    strSQL = GetInsertSQL()
                    '  只有在内部的主键是自动的才使用，否则使用事物保证主键
                    lCheckNoteID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive key counts as success; the object then becomes Loaded,
                    ' matching the new row, so a second SaveToDB without edits makes no database
                    ' call.
                    If (lCheckNoteID > 0) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysObjStatusConstants.SysObjStatus_Changed
                    ' The UPDATE rewrites every column, not just the edited ones, keyed on
                    ' lCheckNoteID.
                    strSQL = GetUpdateSQL()
                    ' The state returns to Loaded only when DB_ExecUpdateSQL reports success; on
                    ' failure it stays Changed, so the edits remain and a retry updates again.
                    If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Loaded
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' Loaded means nothing has changed since the last load or save, so this returns
                ' True with no database call.
                Case SysObjStatusConstants.SysObjStatus_Loaded
                    SaveToDB = True

                ' Released, or any other value forced through ObjStatus, is refused with a message
                ' and False.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            ' Without a connection no SQL is built and the object's state is left as it was.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ' F: 4. Delete 删除数据
    '*********************************************************************
    '*********************************************************************
    '  Title:       Delete 标题
    '  Parameters:
    '      Key - Description
    '  Returns:     Boolean
    '  Description: 说明
    '*********************************************************************
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lCheckNoteID
        End If
        ' With no key passed and no own ID, the function stops here with a message and False,
        ' before any database access.
        If lKey < 0 Then
            '  Assert Key
            ' Assert Info !!!
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' The row is read before deleting, so a missing key is reported instead of running a
        ' DELETE that removes nothing. The read also overwrites this object's fields with that
        ' row, even when the key is not its own, while its ID and state stay unchanged.
        If Not LoadDataFromDB(lKey) Then
            '  Assert Data
            ' Assert Info !!!
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If

        If G_objService.DB_IsConnect() Then
            ' The key is an Integer, so only digits are appended; key 42 gives "Delete From
            ' SvcCheckNote Where CheckNoteID= 42".
            strSQL = "Delete From SvcCheckNote Where CheckNoteID= " & lKey

            If (G_objService.DB_ExecUpdateSQL(strSQL, False)) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_Created
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                ' Jumping to L1 skips ClearData, so after a failed DELETE the object keeps the
                ' fields just read from the target row and Delete returns False.
                GoTo L1
            End If

            Delete = True

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' After a successful delete every field is reset, with ID -1 and state Created, so saving
        ' this object now would insert a row of default values rather than restore the deleted
        ' one.
        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function

    End Function

    ' F: 5. LoadDataFromDB 从数据库加载数据
    '*********************************************************************
    '*********************************************************************
    '  Title:       LoadDataFromDB 标题
    '  Parameters:
    '      Key - Description
    '  Returns:     Boolean
    '  Description: 说明
    '*********************************************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim rsData As Recordset
        Dim strSQL As String

        On Error GoTo L0

        ' Select * reads every column, and the fields below are then taken by name. Column order
        ' in the table does not matter, but each name must exist, or a runtime error sends control
        ' to L0 with some fields already overwritten.
        strSQL = "Select * From SvcCheckNote Where CheckNoteID= " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' EOF right after the query means no row matched; the function returns False without a
        ' message and without touching any field. If several rows match, only the first is read.
        If (rsData.EOF) Then
            LoadDataFromDB = False
            Exit Function
        End If

        ' True is set before the field reads; an error during them reaches L0, which sets it back
        ' to False.
        LoadDataFromDB = True
        ' String columns pass through SB_MyTrim, numeric ones through SB_MyVal and dates through
        ' DB_MyDate, each given the raw field Value; with Option Strict Off their results convert
        ' implicitly to each field's type.
        strCheckNoteFlowCode = G_objService.SB_MyTrim(rsData.Fields("CheckNoteFlowCode").Value)
        strCheckNoteCode = G_objService.SB_MyTrim(rsData.Fields("CheckNoteCode").Value)
        lCheckNoteType = G_objService.SB_MyVal(rsData.Fields("CheckNoteType").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        strCheckObjectNo = G_objService.SB_MyTrim(rsData.Fields("CheckObjectNo").Value)
        strCheckContact = G_objService.SB_MyTrim(rsData.Fields("CheckContact").Value)
        strCheckContactTel = G_objService.SB_MyTrim(rsData.Fields("CheckContactTel").Value)
        strCheckContactEmail = G_objService.SB_MyTrim(rsData.Fields("CheckContactEmail").Value)
        lCheckStatus = G_objService.SB_MyVal(rsData.Fields("CheckStatus").Value)
        strCheckNote = G_objService.SB_MyTrim(rsData.Fields("CheckNote").Value)
        lCheckOverFlag = G_objService.SB_MyVal(rsData.Fields("CheckOverFlag").Value)
        dtCheckOverDate = G_objService.DB_MyDate(rsData.Fields("CheckOverDate").Value)
        strCheckOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("CheckOverPersonNo").Value)
        lChkCurrType = G_objService.SB_MyVal(rsData.Fields("ChkCurrType").Value)
        ' The Decimal fields are filled from SB_MyVal too, with the result converted to Decimal
        ' implicitly.
        cChkExchRate = G_objService.SB_MyVal(rsData.Fields("ChkExchRate").Value)
        lChkCdtDbtType = G_objService.SB_MyVal(rsData.Fields("ChkCdtDbtType").Value)
        cChkTotalAmount = G_objService.SB_MyVal(rsData.Fields("ChkTotalAmount").Value)
        cChkTotalDebitRMB = G_objService.SB_MyVal(rsData.Fields("ChkTotalDebitRMB").Value)
        cChkTotalCreditRMB = G_objService.SB_MyVal(rsData.Fields("ChkTotalCreditRMB").Value)
        lAirSeaType = G_objService.SB_MyVal(rsData.Fields("AirSeaType").Value)
        lImExType = G_objService.SB_MyVal(rsData.Fields("ImExType").Value)
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
        lStatementType = G_objService.SB_MyVal(rsData.Fields("StatementType").Value)
        dtStatementDate = G_objService.DB_MyDate(rsData.Fields("StatementDate").Value)
        lCheckSubmitFlag = G_objService.SB_MyVal(rsData.Fields("CheckSubmitFlag").Value)
        dtCheckSubmitDate = G_objService.DB_MyDate(rsData.Fields("CheckSubmitDate").Value)
        strCheckSubmitPersonNo = G_objService.SB_MyTrim(rsData.Fields("CheckSubmitPersonNo").Value)
        ' The ID is not read from the row: LoadFromDB sets it from the key after success, and
        ' Delete leaves it alone.
        lInnerType = G_objService.SB_MyVal(rsData.Fields("InnerType").Value)

        Exit Function

L0:
        ' L0 only records the error and returns False; the caller decides whether to clear the
        ' object.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        Exit Function

    End Function

    ' F: 6. GetUpdateSQL 的 Titile
    '*********************************************************************
    '*********************************************************************
    '  Title:       GetUpdateSQL 的 Titile
    '  Returns:     String
    '*********************************************************************
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        '   !!!2. x!!! 赋值
        strSQL = "Update SvcCheckNote Set "
        ' String values pass through SB_FormatSQLString and are wrapped in single quotes, while
        ' integer and decimal values are concatenated bare.
        strSQL = strSQL & "CheckNoteFlowCode ='" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
        strSQL = strSQL & "CheckNoteCode ='" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
        ' With lCheckNoteType 3, this line appends "CheckNoteType =3,".
        strSQL = strSQL & "CheckNoteType =" & lCheckNoteType & ","
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' Dates always use the fixed "yyyy-MM-dd HH:mm:ss" pattern inside quotes; a cleared date
        ' is written as '1900-01-01 00:00:00', not NULL.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "CheckObjectNo ='" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
        strSQL = strSQL & "CheckContact ='" & G_objService.SB_FormatSQLString(strCheckContact) & "',"
        strSQL = strSQL & "CheckContactTel ='" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
        strSQL = strSQL & "CheckContactEmail ='" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
        strSQL = strSQL & "CheckStatus =" & lCheckStatus & ","
        strSQL = strSQL & "CheckNote ='" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & "CheckOverFlag =" & lCheckOverFlag & ","
        strSQL = strSQL & "CheckOverDate ='" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckOverPersonNo ='" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
        strSQL = strSQL & "ChkCurrType =" & lChkCurrType & ","
        strSQL = strSQL & "ChkExchRate =" & cChkExchRate & ","
        strSQL = strSQL & "ChkCdtDbtType =" & lChkCdtDbtType & ","
        strSQL = strSQL & "ChkTotalAmount =" & cChkTotalAmount & ","
        strSQL = strSQL & "ChkTotalDebitRMB =" & cChkTotalDebitRMB & ","
        strSQL = strSQL & "ChkTotalCreditRMB =" & cChkTotalCreditRMB & ","
        strSQL = strSQL & "AirSeaType =" & lAirSeaType & ","
        strSQL = strSQL & "ImExType =" & lImExType & ","
        strSQL = strSQL & "LatestDate ='" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "LatestPersonNo ='" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & "StatementType =" & lStatementType & ","
        strSQL = strSQL & "StatementDate ='" & Format(dtStatementDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckSubmitFlag =" & lCheckSubmitFlag & ","
        strSQL = strSQL & "CheckSubmitDate ='" & Format(dtCheckSubmitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckSubmitPersonNo ='" & G_objService.SB_FormatSQLString(strCheckSubmitPersonNo) & "',"
        ' The last column has no trailing comma, so a column added after it must add one here
        ' before its own text.
        strSQL = strSQL & "InnerType =" & lInnerType & ""

        ' SaveToDB builds this only in the Changed state, which ChangeObjStatus sets only from
        ' Loaded, so the ID normally came from a load or an insert.
        strSQL = strSQL & " Where CheckNoteID =" & lCheckNoteID

        GetUpdateSQL = strSQL
        Exit Function

    End Function

    ' F: 7. GetInsertSQL 的 Titile
    '*********************************************************************
    '*********************************************************************
    '  Title:       GetInsertSQL 的 Titile
    '  Returns:     String
    '*********************************************************************
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' CheckNoteID is left out of the column list; SaveToDB reads the new key back through
        ' DB_GetInsertID.
        strSQL = "Insert Into SvcCheckNote ("
        strSQL = strSQL & "CheckNoteFlowCode,"
        strSQL = strSQL & "CheckNoteCode,"
        strSQL = strSQL & "CheckNoteType,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "CheckObjectNo,"
        strSQL = strSQL & "CheckContact,"
        strSQL = strSQL & "CheckContactTel,"
        strSQL = strSQL & "CheckContactEmail,"
        strSQL = strSQL & "CheckStatus,"
        strSQL = strSQL & "CheckNote,"
        strSQL = strSQL & "CheckOverFlag,"
        strSQL = strSQL & "CheckOverDate,"
        strSQL = strSQL & "CheckOverPersonNo,"
        strSQL = strSQL & "ChkCurrType,"
        strSQL = strSQL & "ChkExchRate,"
        strSQL = strSQL & "ChkCdtDbtType,"
        strSQL = strSQL & "ChkTotalAmount,"
        strSQL = strSQL & "ChkTotalDebitRMB,"
        strSQL = strSQL & "ChkTotalCreditRMB,"
        strSQL = strSQL & "AirSeaType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "StatementType,"
        strSQL = strSQL & "StatementDate,"
        strSQL = strSQL & "CheckSubmitFlag,"
        strSQL = strSQL & "CheckSubmitDate,"
        strSQL = strSQL & "CheckSubmitPersonNo,"
        strSQL = strSQL & "InnerType"
        ' The column list and the Values list each have 32 entries in the same order; a column
        ' added to one and not the other, or at a different position, shifts every later value
        ' into the wrong column.
        strSQL = strSQL & ") Values("

        ' Values are formatted as in GetUpdateSQL: strings quoted after SB_FormatSQLString, dates
        ' as quoted fixed-pattern text, numbers bare.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNoteFlowCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNoteCode) & "',"
        strSQL = strSQL & lCheckNoteType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContact) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContactTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckContactEmail) & "',"
        strSQL = strSQL & lCheckStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckNote) & "',"
        strSQL = strSQL & lCheckOverFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckOverPersonNo) & "',"
        strSQL = strSQL & lChkCurrType & ","
        strSQL = strSQL & cChkExchRate & ","
        strSQL = strSQL & lChkCdtDbtType & ","
        strSQL = strSQL & cChkTotalAmount & ","
        strSQL = strSQL & cChkTotalDebitRMB & ","
        strSQL = strSQL & cChkTotalCreditRMB & ","
        strSQL = strSQL & lAirSeaType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLatestPersonNo) & "',"
        strSQL = strSQL & lStatementType & ","
        strSQL = strSQL & "'" & Format(dtStatementDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lCheckSubmitFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckSubmitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckSubmitPersonNo) & "',"
        ' No comma after the last value, because the closing parenthesis follows next.
        strSQL = strSQL & lInnerType & ""

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
        Exit Function

    End Function

    ' F: 8. ClearData 清除数据
    '*********************************************************************
    '*********************************************************************
    '  Title:       ClearData 标题
    '  Parameters:
    '       bCopy - Description
    '  Description: 说明
    '*********************************************************************
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Created here means that saving a cleared object inserts a new row rather than updating
        ' one.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Created

        ' -1 is the no-row marker that LoadFromDB, CopyFromDB and Delete detect with their lKey <
        ' 0 tests.
        lCheckNoteID = -1
        strCheckNoteFlowCode = ""
        strCheckNoteCode = ""
        ' Integer codes reset to -1 and decimals to 0; saving a cleared object writes these values
        ' into the row as they are.
        lCheckNoteType = -1
        strDepartmentNo = ""
        strSectionNo = ""
        ' Dates reset to 1900-01-01 rather than Date's own default, and both SQL builders write
        ' that value literally.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strCheckObjectNo = ""
        strCheckContact = ""
        strCheckContactTel = ""
        strCheckContactEmail = ""
        lCheckStatus = -1
        strCheckNote = ""
        lCheckOverFlag = -1
        dtCheckOverDate = CDate("1900-01-01")
        strCheckOverPersonNo = ""
        lChkCurrType = -1
        cChkExchRate = 0.0
        lChkCdtDbtType = -1
        cChkTotalAmount = 0.0
        cChkTotalDebitRMB = 0.0
        cChkTotalCreditRMB = 0.0
        lAirSeaType = -1
        lImExType = -1
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lStatementType = -1
        dtStatementDate = CDate("1900-01-01")
        lCheckSubmitFlag = -1
        dtCheckSubmitDate = CDate("1900-01-01")
        strCheckSubmitPersonNo = ""
        lInnerType = -1

    End Sub

    ' F: 9. SetDefaultNew 设置默认值
    '*********************************************************************
    '*********************************************************************
    '  Title:       SetDefaultNew 设置默认值
    '  Description: 说明
    '*********************************************************************
    Private Sub SetDefaultNew()
        ' Delegates to ClearData, so construction and clearing leave the object in the same state.
        Call ClearData()
    End Sub

    ' F: 10. ChangeObjStatus 改变对象状态
    '*********************************************************************
    '*********************************************************************
    '  Title:       ChangeObjStatus 改变对象状态
    '  Description: 说明
    '*********************************************************************
    Private Sub ChangeObjStatus()
        '   !!!2. x!!! 对象状态
        Select Case lObjStatus
            ' Created stays Created, so a new object edited through the setters is still inserted,
            ' not updated.
            Case SysObjStatusConstants.SysObjStatus_Created
            Case SysObjStatusConstants.SysObjStatus_Changed
            Case SysObjStatusConstants.SysObjStatus_Loaded
                ' Only Loaded turns into Changed; this is the only transition that makes SaveToDB
                ' build an UPDATE.
                lObjStatus = SysObjStatusConstants.SysObjStatus_Changed

            ' Released is left alone, so edits to a released object do not make it saveable;
            ' SaveToDB still refuses it.
            Case SysObjStatusConstants.SysObjStatus_Released
        End Select
    End Sub

End Class
