' Holds one row of the SvcOrderNode table as an object: an order bill id, a vehicle dispatch bill
' id, and ten node groups of flag, person number, date and actual date, all read and written
' through the ADODB-backed G_objService. lObjStatus tracks the object's state. A setter that
' really changes a value calls ChangeObjStatus, which turns RecordExisted into RecordChanged.
' SaveToDB then reads that state and issues an INSERT from GetInsertSQL, an UPDATE from
' GetUpdateSQL, or nothing. LoadFromDB and CopyFromDB fill the fields through LoadDataFromDB, and
' ClearData resets every field to its default and the state to RecordNew. Every database method
' first checks G_objService.DB_IsConnect, and SetService assigns that service only when it reports
' a connection. Failures append text to strErrorMsg, which callers read through ErrorMessage.
Option Strict Off

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Public Class SvcOrderNode
    Inherits SysBaseCargo

    ''' <summary>
    ''' Lifecycle state that SaveToDB branches on: RecordNew gives an INSERT, RecordChanged an
    ''' UPDATE, RecordExisted no database work, and any other value, such as RecordMissed, is
    ''' rejected as an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error text is built up by appending: each error handler adds ErrorToString() to whatever is
    ''' already here. Within this class only the ErrorMessage setter replaces it, so messages from
    ''' several failed calls run together until a caller resets it.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. -1 means the object has no row yet; ClearData and CopyFromDB set
    ''' that value. SaveToDB overwrites it with the value DB_GetInsertID returns after an insert.
    ''' </summary>
    Private lOrderNodeID As Integer                    '财务单据节点流水号
    ''' <summary>
    ''' Set to -1 by ClearData. An insert writes that -1 unless a caller assigns a real id first.
    ''' </summary>
    Private lOrderBillID As Integer                    '订单流水号
    Private lTrkCarBillID As Integer                    '车辆调度单流水号
    ''' <summary>
    ''' Node group 1 starts here. Groups 1 to 10 each hold an Integer flag, a person-number string,
    ''' a date and an actual date, and every group is read, compared, written and reset the same
    ''' way.
    ''' </summary>
    Private lOrderNode1Flag As Integer                '任务节点标识
    Private strOrderNode1PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode1Date As Date                    '任务结束日期
    ''' <summary>
    ''' This is group 1's actual date. Its column and property are named OrderNodeActualDate,
    ''' without the digit 1 that groups 2 to 10 carry, so a loop that builds names from the group
    ''' number would miss this one.
    ''' </summary>
    Private dtOrderNodeActualDate As Date                'ActualDate
    ''' <summary>
    ''' Group 2. The fields from here to group 10 follow group 1's layout exactly.
    ''' </summary>
    Private lOrderNode2Flag As Integer                '任务节点标识
    Private strOrderNode2PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode2Date As Date                    '任务结束日期
    Private dtOrderNode2ActualDate As Date                'ActualDate
    Private lOrderNode3Flag As Integer                '任务节点标识
    Private strOrderNode3PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode3Date As Date                    '任务结束日期
    Private dtOrderNode3ActualDate As Date                'ActualDate
    Private lOrderNode4Flag As Integer                '任务节点标识
    Private strOrderNode4PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode4Date As Date                    '任务结束日期
    Private dtOrderNode4ActualDate As Date                'ActualDate
    Private lOrderNode5Flag As Integer                '任务节点标识
    Private strOrderNode5PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode5Date As Date                    '任务结束日期
    Private dtOrderNode5ActualDate As Date                'ActualDate
    Private lOrderNode6Flag As Integer                '任务节点标识
    Private strOrderNode6PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode6Date As Date                    '任务结束日期
    Private dtOrderNode6ActualDate As Date                'ActualDate
    Private lOrderNode7Flag As Integer                '任务节点标识
    Private strOrderNode7PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode7Date As Date                    '任务结束日期
    Private dtOrderNode7ActualDate As Date                'ActualDate
    Private lOrderNode8Flag As Integer                '任务节点标识
    Private strOrderNode8PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode8Date As Date                    '任务结束日期
    Private dtOrderNode8ActualDate As Date                'ActualDate
    Private lOrderNode9Flag As Integer                '任务节点标识
    Private strOrderNode9PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode9Date As Date                    '任务结束日期
    Private dtOrderNode9ActualDate As Date                'ActualDate
    ''' <summary>
    ''' Group 10 is the last group. GetUpdateSQL and GetInsertSQL end their lists with its actual
    ''' date, so that column carries no trailing comma.
    ''' </summary>
    Private lOrderNode10Flag As Integer                '任务节点标识
    Private strOrderNode10PersonNo As String            '结束任务节点员工编号
    Private dtOrderNode10Date As Date                    '任务结束日期
    Private dtOrderNode10ActualDate As Date                'ActualDate

    ''' <summary>
    ''' Goes through SetDefaultNew to ClearData, so a new object starts as RecordNew with
    ''' OrderNodeID -1, ids -1, flags 0, empty strings and all dates at 1900-01-01.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Replaces the shared G_objService only when objSvc reports a connection. On False the
    ''' previous service is left as it was, so later database calls keep using it.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
#Region "Properties"

    ''' <summary>
    ''' The setter writes lObjStatus directly and skips ChangeObjStatus. A caller can therefore
    ''' force the next SaveToDB path, for example RecordNew for an INSERT or RecordChanged for an
    ''' UPDATE, whatever the fields hold.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        '--- 设置当前对象的状态。
        '    输入参数：新的状态
        Set(ByVal Value As SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set

        Get
            ObjStatus = lObjStatus
        End Get
    End Property
    ''' <summary>
    ''' Assigning an empty string here is the only way this class offers to clear the messages that
    ''' failed calls have built up.
    ''' </summary>
    Public Property ErrorMessage() As String
        Set(ByVal Value As String)
            strErrorMsg = Value
        End Set
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Unlike every other data setter, this one never calls ChangeObjStatus. Changing only the key
    ''' of a RecordExisted object leaves SaveToDB with nothing to do. If another field is changed as
    ''' well, the UPDATE targets the new key, because GetUpdateSQL puts lOrderNodeID in its Where
    ''' clause.
    ''' </summary>
    Public Property OrderNodeID() As Integer                'OrderNodeID
        Set(ByVal Value As Integer)
            lOrderNodeID = Value
        End Set
        Get
            Return lOrderNodeID
        End Get
    End Property

    ''' <summary>
    ''' Pattern used by all data setters: the value is compared first, and ChangeObjStatus runs only
    ''' on a real change. Example: a loaded object (RecordExisted) with OrderBillID 12 is assigned
    ''' 12 again; the state stays RecordExisted and SaveToDB returns True without touching the
    ''' database. Assigning 13 turns the state into RecordChanged.
    ''' </summary>
    Public Property OrderBillID() As Integer                '订单流水号
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderBillID
        End Get
    End Property

    Public Property TrkCarBillID() As Integer                '车辆调度单流水号
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lTrkCarBillID
        End Get
    End Property

    Public Property OrderNode1Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            ' Any difference in the flag number counts as a change. The flag values themselves are
            ' not checked here.
            If lOrderNode1Flag <> Value Then
                lOrderNode1Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode1Flag
        End Get
    End Property

    Public Property OrderNode1PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            ' VB's string <> treats Nothing and "" as equal. Assigning Nothing over a stored "" is
            ' therefore not a change and does not mark the object dirty.
            If strOrderNode1PersonNo <> Value Then
                strOrderNode1PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode1PersonNo
        End Get
    End Property

    Public Property OrderNode1Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            ' Date comparison includes the time part. Assigning the same day with a different time
            ' marks the object changed, and GetUpdateSQL writes the time to the second.
            If dtOrderNode1Date <> Value Then
                dtOrderNode1Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode1Date
        End Get
    End Property

    ''' <summary>
    ''' This is group 1's actual date, even though the number is missing from its name. It follows
    ''' the same compare-then-mark rule as the other setters.
    ''' </summary>
    Public Property OrderNodeActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNodeActualDate <> Value Then
                dtOrderNodeActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNodeActualDate
        End Get
    End Property

    Public Property OrderNode2Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            ' Groups 2 to 10 repeat the group 1 setters. A new property added to any group needs
            ' the same compare-and-ChangeObjStatus step, or an edit to a loaded object will not be
            ' saved.
            If lOrderNode2Flag <> Value Then
                lOrderNode2Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode2Flag
        End Get
    End Property

    Public Property OrderNode2PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode2PersonNo <> Value Then
                strOrderNode2PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode2PersonNo
        End Get
    End Property

    Public Property OrderNode2Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode2Date <> Value Then
                dtOrderNode2Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode2Date
        End Get
    End Property

    Public Property OrderNode2ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode2ActualDate <> Value Then
                dtOrderNode2ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode2ActualDate
        End Get
    End Property

    Public Property OrderNode3Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode3Flag <> Value Then
                lOrderNode3Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode3Flag
        End Get
    End Property

    Public Property OrderNode3PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode3PersonNo <> Value Then
                strOrderNode3PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode3PersonNo
        End Get
    End Property

    Public Property OrderNode3Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode3Date <> Value Then
                dtOrderNode3Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode3Date
        End Get
    End Property

    Public Property OrderNode3ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode3ActualDate <> Value Then
                dtOrderNode3ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode3ActualDate
        End Get
    End Property

    Public Property OrderNode4Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode4Flag <> Value Then
                lOrderNode4Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode4Flag
        End Get
    End Property

    Public Property OrderNode4PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            ' Same string rule as group 1: a change in text, but not a swap between Nothing and
            ' "", marks the object changed.
            If strOrderNode4PersonNo <> Value Then
                strOrderNode4PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode4PersonNo
        End Get
    End Property

    Public Property OrderNode4Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode4Date <> Value Then
                dtOrderNode4Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode4Date
        End Get
    End Property

    Public Property OrderNode4ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode4ActualDate <> Value Then
                dtOrderNode4ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode4ActualDate
        End Get
    End Property

    Public Property OrderNode5Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode5Flag <> Value Then
                lOrderNode5Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode5Flag
        End Get
    End Property

    Public Property OrderNode5PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode5PersonNo <> Value Then
                strOrderNode5PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode5PersonNo
        End Get
    End Property

    Public Property OrderNode5Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode5Date <> Value Then
                dtOrderNode5Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode5Date
        End Get
    End Property

    Public Property OrderNode5ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode5ActualDate <> Value Then
                dtOrderNode5ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode5ActualDate
        End Get
    End Property

    Public Property OrderNode6Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode6Flag <> Value Then
                lOrderNode6Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode6Flag
        End Get
    End Property

    Public Property OrderNode6PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode6PersonNo <> Value Then
                strOrderNode6PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode6PersonNo
        End Get
    End Property

    Public Property OrderNode6Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            ' Same date rule as group 1: a difference only in seconds still counts as a change.
            If dtOrderNode6Date <> Value Then
                dtOrderNode6Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode6Date
        End Get
    End Property

    Public Property OrderNode6ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode6ActualDate <> Value Then
                dtOrderNode6ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode6ActualDate
        End Get
    End Property

    Public Property OrderNode7Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode7Flag <> Value Then
                lOrderNode7Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode7Flag
        End Get
    End Property

    Public Property OrderNode7PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode7PersonNo <> Value Then
                strOrderNode7PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode7PersonNo
        End Get
    End Property

    Public Property OrderNode7Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode7Date <> Value Then
                dtOrderNode7Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode7Date
        End Get
    End Property

    Public Property OrderNode7ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode7ActualDate <> Value Then
                dtOrderNode7ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode7ActualDate
        End Get
    End Property

    Public Property OrderNode8Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode8Flag <> Value Then
                lOrderNode8Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode8Flag
        End Get
    End Property

    Public Property OrderNode8PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode8PersonNo <> Value Then
                strOrderNode8PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode8PersonNo
        End Get
    End Property

    Public Property OrderNode8Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode8Date <> Value Then
                dtOrderNode8Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode8Date
        End Get
    End Property

    Public Property OrderNode8ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode8ActualDate <> Value Then
                dtOrderNode8ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode8ActualDate
        End Get
    End Property

    Public Property OrderNode9Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            If lOrderNode9Flag <> Value Then
                lOrderNode9Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode9Flag
        End Get
    End Property

    Public Property OrderNode9PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode9PersonNo <> Value Then
                strOrderNode9PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode9PersonNo
        End Get
    End Property

    Public Property OrderNode9Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode9Date <> Value Then
                dtOrderNode9Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode9Date
        End Get
    End Property

    Public Property OrderNode9ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode9ActualDate <> Value Then
                dtOrderNode9ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode9ActualDate
        End Get
    End Property

    Public Property OrderNode10Flag() As Integer                '任务节点标识
        Set(ByVal Value As Integer)
            ' Group 10 setters follow the same rule. These are the last properties SaveToDB
            ' depends on to detect edits.
            If lOrderNode10Flag <> Value Then
                lOrderNode10Flag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return lOrderNode10Flag
        End Get
    End Property

    Public Property OrderNode10PersonNo() As String            '结束任务节点员工编号
        Set(ByVal Value As String)
            If strOrderNode10PersonNo <> Value Then
                strOrderNode10PersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return strOrderNode10PersonNo
        End Get
    End Property

    Public Property OrderNode10Date() As Date                    '任务结束日期
        Set(ByVal Value As Date)
            If dtOrderNode10Date <> Value Then
                dtOrderNode10Date = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode10Date
        End Get
    End Property

    Public Property OrderNode10ActualDate() As Date                'ActualDate
        Set(ByVal Value As Date)
            If dtOrderNode10ActualDate <> Value Then
                dtOrderNode10ActualDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Return dtOrderNode10ActualDate
        End Get
    End Property

#End Region
#Region "Methods"

    ''' <summary>
    ''' Reads one row into the object and marks it RecordExisted. The default lKey of -1 means
    ''' "reload the key the object already holds". Example: LoadFromDB(25) reads row 25, while
    ''' LoadFromDB() on a fresh object resolves to -1 and returns False at once, leaving fields and
    ''' the error text untouched.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '--- 读入一条记录
        '    输出参数：无
        '    返回结果：True - 成功
        On Error GoTo ErrorHandle

        Dim bResult As Boolean
        Dim blnResult As Boolean
        ' Despite its name, this is an Integer key holding the resolved row id.
        Dim bytKey As Integer

        bytKey = lKey
        If bytKey < 0 Then
            bytKey = lOrderNodeID
        End If
        ' Second check: both the argument and the held id are negative, so there is no row to ask
        ' for and the function returns its default False.
        If bytKey < 0 Then
            Exit Function
        End If

        blnResult = False
        '-----读入数
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB overwrites the fields one by one. On False, whether no row exists or
            ' a read failed, the jump to ErrorHandle calls ClearData, so a failed load also
            ' discards the data the object held before.
            bResult = LoadDataFromDB(bytKey)
            If bResult Then
                ' Keeps the held key equal to the key that was asked for after a successful read.
                lOrderNodeID = bytKey
                blnResult = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        ' Marks the object as matching the database, so later setters switch it to RecordChanged
        ' and SaveToDB issues an UPDATE rather than an INSERT.
        lObjStatus = SysObjStatusConstants.RecordExisted

        LoadFromDB = blnResult
        Exit Function

' Reached both through explicit GoTo and through runtime errors caught by On Error. In both cases
' the object is reset, ErrorToString() is appended to the message, and False is returned.
ErrorHandle:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False

    End Function

    ''' <summary>
    ''' Makes the object a template for a new row: it loads the source row, then marks the object
    ''' RecordNew with no key, so the next SaveToDB inserts a second row with the same values. It
    ''' returns False without a message when no key can be resolved.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '--- 拷贝后读入一条记录，把状态设为“新建记录” 
        Dim bResult As Boolean
        Dim bytKey As Integer

        bytKey = lKey
        If bytKey < 0 Then
            bytKey = lOrderNodeID
        End If
        If bytKey < 0 Then
            Exit Function
        End If

        ' Shortcut when the object already holds this unchanged row: no database read, only the
        ' state changes. lOrderNodeID keeps the source key until SaveToDB replaces it with the new
        ' one; GetInsertSQL does not use the key. A RecordChanged object with the same key skips
        ' this branch and reloads, discarding unsaved edits.
        If bytKey = lOrderNodeID And lObjStatus = SysObjStatusConstants.RecordExisted Then
            lObjStatus = SysObjStatusConstants.RecordNew
            CopyFromDB = True
            Exit Function
        End If

        ' Goes through LoadFromDB, so a failure also clears the object and appends the error text.
        bResult = LoadFromDB(bytKey)
        If bResult Then
            ' Drops the source key so the object counts as having no row of its own until SaveToDB
            ' inserts one.
            lOrderNodeID = -1
            lObjStatus = SysObjStatusConstants.RecordNew
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus and moves it to RecordExisted on success. Unlike
    ''' LoadFromDB, a failure here keeps the field values and the state, so the caller can fix the
    ''' problem and call again.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '--- 存一条记录到数据库
        Dim blnResult As Boolean
        Dim strSQL As String

        On Error GoTo ErrorHandle
        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case SysObjStatusConstants.RecordNew
                    '---------插入一条记录
                    strSQL = GetInsertSQL()
                    ' The insert statement has no OrderNodeID column, so the new key comes back
                    ' from DB_GetInsertID. Any result of 0 or below counts as failure. That value
                    ' still lands in lOrderNodeID, and the state stays RecordNew.
                    lOrderNodeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderNodeID > 0 Then
                        lObjStatus = SysObjStatusConstants.RecordExisted
                        blnResult = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.RecordChanged
                    '--------修改一条记录
                    strSQL = GetUpdateSQL()
                    ' The UPDATE targets lOrderNodeID and writes every column, not only the ones
                    ' that changed. A False result from DB_ExecUpdateSQL leaves the state
                    ' RecordChanged for a retry.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.RecordExisted
                        blnResult = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If
                ' Nothing was edited since the load or the last save, so this counts as success
                ' without any SQL.
                Case SysObjStatusConstants.RecordExisted
                    '--------没有改变不需要存储：
                    blnResult = True
                ' Catches RecordMissed and any state set from outside through ObjStatus that this
                ' Select does not list.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        SaveToDB = blnResult
        Exit Function

ErrorHandle:

        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row with the given key, or the held key when lKey is -1. When neither is 0 or
    ''' above, it sets a message and returns False without going through ErrorHandle.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '--- 删除一条记录
        '    输入参数：lKey - 流水号
        '    返回结果：True - 成功, False - 失败
        On Error GoTo ErrorHandle

        Dim blnResult As Boolean
        Dim strSQL As String
        Dim bytKey As Integer

        bytKey = lKey
        If bytKey < 0 Then
            bytKey = lOrderNodeID
        End If
        If bytKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        blnResult = False
        If G_objService.DB_IsConnect Then
            ' Deletes by key alone. Delete(7) removes row 7 even when the object holds row 5.
            strSQL = "Delete From SvcOrderNode Where OrderNodeID= " & CStr(bytKey)

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The object no longer matches a stored row. ClearData below also resets the state
                ' and the fields, so the object ends empty after any successful delete.
                lObjStatus = SysObjStatusConstants.RecordNew
                blnResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If

            blnResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If
        Delete = blnResult
        ' Runs only on the success path. When the delete fails, the fields stay as they were.
        Call ClearData()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False

    End Function

    ''' <summary>
    ''' Selects the row by key and copies every column into the fields. It returns False for no
    ''' matching row without adding any message; LoadFromDB supplies the error path. If an exception
    ''' happens partway, the fields already copied stay overwritten until the caller's ClearData
    ''' runs.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '--- 从数据库读入数据记录
        '    输入参数：lKey - 流水号
        '    返回结果：True - 成功
        On Error GoTo ErrorHandle
        '-----读入
        Dim rsBuf As Recordset
        Dim blnResult As Boolean

        ' lKey is an Integer, so CStr produces plain digits for the Where clause.
        rsBuf = G_objService.DB_ExecSelectSQL("Select * From SvcOrderNode Where OrderNodeID = " & CStr(lKey), False)
        ' EOF straight after opening means no row has this OrderNodeID. The recordset is closed
        ' before returning so it is not left open.
        If rsBuf.EOF Then
            Call CloseRecordset(rsBuf)
            LoadDataFromDB = False
            Exit Function
        Else
            blnResult = True
        End If

        ' Numeric columns go through SB_MyVal and then CInt. A value outside the Integer range
        ' makes CInt raise an overflow, which lands in ErrorHandle.
        lOrderNodeID = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNodeID").Value))
        lOrderBillID = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderBillID").Value))                        '订单流水号
        lTrkCarBillID = CInt(G_objService.SB_MyVal(rsBuf.Fields("TrkCarBillID").Value))                        '车辆调度单流水号
        lOrderNode1Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode1Flag").Value))                    '任务节点标识
        ' Text columns go through SB_MyTrim and date columns through DB_MyDate, instead of
        ' assigning Field.Value directly to the typed fields.
        strOrderNode1PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode1PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode1Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode1Date").Value)                '任务结束日期
        ' Group 1's actual date is read from the column named OrderNodeActualDate, which has no
        ' digit.
        dtOrderNodeActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNodeActualDate").Value)        'ActualDate
        lOrderNode2Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode2Flag").Value))                    '任务节点标识
        strOrderNode2PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode2PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode2Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode2Date").Value)                '任务结束日期
        dtOrderNode2ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode2ActualDate").Value)        'ActualDate
        lOrderNode3Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode3Flag").Value))                    '任务节点标识
        strOrderNode3PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode3PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode3Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode3Date").Value)                '任务结束日期
        dtOrderNode3ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode3ActualDate").Value)        'ActualDate
        lOrderNode4Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode4Flag").Value))                    '任务节点标识
        strOrderNode4PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode4PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode4Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode4Date").Value)                '任务结束日期
        dtOrderNode4ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode4ActualDate").Value)        'ActualDate
        lOrderNode5Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode5Flag").Value))                    '任务节点标识
        strOrderNode5PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode5PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode5Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode5Date").Value)                '任务结束日期
        dtOrderNode5ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode5ActualDate").Value)        'ActualDate
        lOrderNode6Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode6Flag").Value))                    '任务节点标识
        strOrderNode6PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode6PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode6Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode6Date").Value)                '任务结束日期
        dtOrderNode6ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode6ActualDate").Value)        'ActualDate
        lOrderNode7Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode7Flag").Value))                    '任务节点标识
        strOrderNode7PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode7PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode7Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode7Date").Value)                '任务结束日期
        dtOrderNode7ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode7ActualDate").Value)        'ActualDate
        lOrderNode8Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode8Flag").Value))                    '任务节点标识
        strOrderNode8PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode8PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode8Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode8Date").Value)                '任务结束日期
        dtOrderNode8ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode8ActualDate").Value)        'ActualDate
        lOrderNode9Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode9Flag").Value))                    '任务节点标识
        strOrderNode9PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode9PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode9Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode9Date").Value)                '任务结束日期
        dtOrderNode9ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode9ActualDate").Value)        'ActualDate
        lOrderNode10Flag = CInt(G_objService.SB_MyVal(rsBuf.Fields("OrderNode10Flag").Value))                    '任务节点标识
        strOrderNode10PersonNo = G_objService.SB_MyTrim(rsBuf.Fields("OrderNode10PersonNo").Value)        '结束任务节点员工编号
        dtOrderNode10Date = G_objService.DB_MyDate(rsBuf.Fields("OrderNode10Date").Value)                '任务结束日期
        ' Last column read. A new column also needs a line here, in GetUpdateSQL, in both lists of
        ' GetInsertSQL, and in ClearData.
        dtOrderNode10ActualDate = G_objService.DB_MyDate(rsBuf.Fields("OrderNode10ActualDate").Value)        'ActualDate

        ' Closes the recordset on the success path. The error path closes it as well.
        Call CloseRecordset(rsBuf)
        LoadDataFromDB = blnResult
        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' If DB_ExecSelectSQL itself failed, rsBuf is still Nothing. CloseRecordset checks for
        ' that before touching it.
        Call CloseRecordset(rsBuf)
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Closes a recordset only when one exists and its State has the adStateOpen bit set, because
    ''' ADO raises an error when Close is called on a closed recordset. Example: State 5 (open plus
    ''' executing) And adStateOpen (1) gives 1, so it is closed; State 0 gives 0, so it is skipped.
    ''' </summary>
    Private Sub CloseRecordset(ByVal rs As Recordset)
        '--- 关闭记录集
        If Not rs Is Nothing Then
            If (rs.State And ObjectStateEnum.adStateOpen) <> 0 Then
                rs.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds one UPDATE that sets all 42 data columns from the current fields, keyed on
    ''' lOrderNodeID. Strings go through SB_FormatSQLString inside single quotes, numbers through
    ''' CStr, and dates through Format into quoted literals. Example: a date left at the ClearData
    ''' default becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        '--- 修改对象主记录的语句
        '    返回结果：SQL语句
        Dim strSQL As String

        strSQL = "Update SvcOrderNode Set "
        strSQL = strSQL & "OrderBillID=" & CStr(lOrderBillID) & ","                                    '订单流水号
        strSQL = strSQL & "TrkCarBillID=" & CStr(lTrkCarBillID) & ","                                '车辆调度单流水号
        strSQL = strSQL & "OrderNode1Flag=" & CStr(lOrderNode1Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode1PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode1PersonNo) & "'," '结束任务节点员工编号
        ' The "yyyy-MM-dd HH:mm:ss" pattern uses a 24-hour clock and keeps seconds, so a date read
        ' back matches the stored value down to the second.
        strSQL = strSQL & "OrderNode1Date='" & Format(dtOrderNode1Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        ' Group 1's actual date column has no digit in its name. It has to match the name used in
        ' LoadDataFromDB and GetInsertSQL.
        strSQL = strSQL & "OrderNodeActualDate='" & Format(dtOrderNodeActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode2Flag=" & CStr(lOrderNode2Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode2PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode2PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode2Date='" & Format(dtOrderNode2Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode2ActualDate='" & Format(dtOrderNode2ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode3Flag=" & CStr(lOrderNode3Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode3PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode3PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode3Date='" & Format(dtOrderNode3Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode3ActualDate='" & Format(dtOrderNode3ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode4Flag=" & CStr(lOrderNode4Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode4PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode4PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode4Date='" & Format(dtOrderNode4Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode4ActualDate='" & Format(dtOrderNode4ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode5Flag=" & CStr(lOrderNode5Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode5PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode5PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode5Date='" & Format(dtOrderNode5Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode5ActualDate='" & Format(dtOrderNode5ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode6Flag=" & CStr(lOrderNode6Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode6PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode6PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode6Date='" & Format(dtOrderNode6Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode6ActualDate='" & Format(dtOrderNode6ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode7Flag=" & CStr(lOrderNode7Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode7PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode7PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode7Date='" & Format(dtOrderNode7Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode7ActualDate='" & Format(dtOrderNode7ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode8Flag=" & CStr(lOrderNode8Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode8PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode8PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode8Date='" & Format(dtOrderNode8Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode8ActualDate='" & Format(dtOrderNode8ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode9Flag=" & CStr(lOrderNode9Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode9PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode9PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode9Date='" & Format(dtOrderNode9Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "OrderNode9ActualDate='" & Format(dtOrderNode9ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"    'ActualDate
        strSQL = strSQL & "OrderNode10Flag=" & CStr(lOrderNode10Flag) & ","                            '任务节点标识
        strSQL = strSQL & "OrderNode10PersonNo='" & G_objService.SB_FormatSQLString(strOrderNode10PersonNo) & "'," '结束任务节点员工编号
        strSQL = strSQL & "OrderNode10Date='" & Format(dtOrderNode10Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        ' Last assignment, so it carries no trailing comma. The Where clause is added after it
        ' with a leading space.
        strSQL = strSQL & "OrderNode10ActualDate='" & Format(dtOrderNode10ActualDate, "yyyy-MM-dd HH:mm:ss") & "'"    'ActualDate
        ' The row to update is chosen only by the held key. After SaveToDB has set that key, it is
        ' the value DB_GetInsertID returned.
        strSQL = strSQL & " Where OrderNodeID=" & CStr(lOrderNodeID)                                '财务单据节点流水号

        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT with a column list and a Values list that must stay in the same order and
    ''' have the same length. OrderNodeID is left out; SaveToDB takes the new key from
    ''' DB_GetInsertID instead. Values are formatted exactly as in GetUpdateSQL.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        '--- 新增对象主记录的语句
        '    返回结果：SQL语句
        Dim strSQL As String

        strSQL = "Insert Into SvcOrderNode ("
        strSQL = strSQL & "OrderBillID,"                                                        '订单流水号
        strSQL = strSQL & "TrkCarBillID,"                                                        '车辆调度单流水号
        strSQL = strSQL & "OrderNode1Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode1PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode1Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNodeActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode2Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode2PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode2Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode2ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode3Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode3PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode3Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode3ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode4Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode4PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode4Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode4ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode5Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode5PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode5Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode5ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode6Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode6PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode6Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode6ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode7Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode7PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode7Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode7ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode8Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode8PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode8Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode8ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode9Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode9PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode9Date,"                                                    '任务结束日期
        strSQL = strSQL & "OrderNode9ActualDate,"                                                'ActualDate
        strSQL = strSQL & "OrderNode10Flag,"                                                    '任务节点标识
        strSQL = strSQL & "OrderNode10PersonNo,"                                                '结束任务节点员工编号
        strSQL = strSQL & "OrderNode10Date,"                                                    '任务结束日期
        ' The last column name has no comma before the closing ") Values(" text that follows.
        strSQL = strSQL & "OrderNode10ActualDate"                                                'ActualDate
        strSQL = strSQL & ") Values("
        ' The values start here, in the same order as the column names above. Moving one line on
        ' either side shifts every later value into the wrong column.
        strSQL = strSQL & CStr(lOrderBillID) & ","                                                    '订单流水号
        strSQL = strSQL & CStr(lTrkCarBillID) & ","                                                '车辆调度单流水号
        strSQL = strSQL & CStr(lOrderNode1Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode1PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode1Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNodeActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode2Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode2PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode2Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode2ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode3Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode3PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode3Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode3ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode4Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode4PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode4Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode4ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode5Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode5PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode5Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode5ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode6Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode6PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode6Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode6ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode7Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode7PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode7Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode7ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode8Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode8PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode8Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode8ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode9Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode9PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode9Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        strSQL = strSQL & "'" & Format(dtOrderNode9ActualDate, "yyyy-MM-dd HH:mm:ss") & "',"        'ActualDate
        strSQL = strSQL & CStr(lOrderNode10Flag) & ","                                            '任务节点标识
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrderNode10PersonNo) & "',"                '结束任务节点员工编号
        strSQL = strSQL & "'" & Format(dtOrderNode10Date, "yyyy-MM-dd HH:mm:ss") & "',"                '任务结束日期
        ' Last value, with no trailing comma, matching the last column name above.
        strSQL = strSQL & "'" & Format(dtOrderNode10ActualDate, "yyyy-MM-dd HH:mm:ss") & "'"        'ActualDate
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every data field to its default and the state to RecordNew. The constructor, a failed
    ''' LoadFromDB and a successful Delete all call it. It does not touch strErrorMsg, and the bCopy
    ''' argument does not affect what it does.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        '--- 把所有数据清空
        lObjStatus = SysObjStatusConstants.RecordNew

        ' -1 here is the "no row" marker that LoadFromDB, CopyFromDB and Delete check by testing
        ' for a negative key.
        lOrderNodeID = -1                                        '财务单据节点流水号
        lOrderBillID = -1                                        '订单流水号
        ' Set to -1 like OrderBillID, so a new object that is saved without an assignment writes
        ' -1 into both id columns.
        lTrkCarBillID = -1
        lOrderNode1Flag = 0                                        '任务节点标识
        strOrderNode1PersonNo = ""                                '结束任务节点员工编号
        ' The 1900-01-01 default is what an insert writes for any node date that was never set, as
        ' '1900-01-01 00:00:00'.
        dtOrderNode1Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNodeActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode2Flag = 0                                        '任务节点标识
        strOrderNode2PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode2Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode2ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode3Flag = 0                                        '任务节点标识
        strOrderNode3PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode3Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode3ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode4Flag = 0                                        '任务节点标识
        strOrderNode4PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode4Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode4ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode5Flag = 0                                        '任务节点标识
        strOrderNode5PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode5Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode5ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode6Flag = 0                                        '任务节点标识
        strOrderNode6PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode6Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode6ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode7Flag = 0                                        '任务节点标识
        strOrderNode7PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode7Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode7ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode8Flag = 0                                        '任务节点标识
        strOrderNode8PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode8Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode8ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode9Flag = 0                                        '任务节点标识
        strOrderNode9PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode9Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode9ActualDate = CDate("1900-01-01")                'ActualDate
        lOrderNode10Flag = 0                                        '任务节点标识
        strOrderNode10PersonNo = ""                                '结束任务节点员工编号
        dtOrderNode10Date = CDate("1900-01-01")                    '任务结束日期
        dtOrderNode10ActualDate = CDate("1900-01-01")                'ActualDate
    End Sub

    ''' <summary>
    ''' The constructor's only step. It delegates to ClearData so that building an object and
    ''' clearing one produce the same state.
    ''' </summary>
    Private Sub SetDefaultNew()
        '--- 设置为缺省的对象状态
        ClearData()
    End Sub
    ''' <summary>
    ''' Only RecordExisted changes, to RecordChanged. A RecordNew object stays new, so edits made
    ''' before the first save still go out as an INSERT. RecordChanged stays as it is. RecordMissed
    ''' also stays, and SaveToDB rejects it. Example: after LoadFromDB, setting OrderNode3Flag from
    ''' 0 to 1 moves the state to RecordChanged, and the next SaveToDB issues an UPDATE.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '--- 改变当前对象的状态，如果原状态是“没有改变”，则改为“已经改变”
        Select Case lObjStatus
            Case SysObjStatusConstants.RecordNew
            Case SysObjStatusConstants.RecordChanged
            Case SysObjStatusConstants.RecordExisted
                lObjStatus = SysObjStatusConstants.RecordChanged
            Case SysObjStatusConstants.RecordMissed
        End Select

    End Sub
#End Region

End Class
