' Holds one FinMonthlyCloseDetail row in memory and moves it to and from the database through the
' G_objService connection that SetService stores. Every load, copy, save and delete works through
' the status kept in lObjStatus. Loading marks the object Read. Any property setter that really
' changes a value turns Read into Update. SaveToDB then chooses an insert, an update or no write
' from that status. Rows are read with a Select by MonthlyCloseDetailID and written with SQL text
' from GetInsertSQL and GetUpdateSQL. These methods report failure by returning False, usually
' with text appended to ErrorMessage.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex.SysFunc
Public Class FinMonthlyCloseDetail
    Inherits CalvoBex.SysBaseCargo

    '对象状态
    Private lObjStatus As SysObjStatusConstants

    '错误讯息
    Private strErrorMsg As String                               ' Error Message

    ''' <summary>
    ''' Key of the row. -1 means the object has no row yet: ClearData sets it, and CopyFromDB sets
    ''' it after a copy. SaveToDB replaces it with the ID returned by the insert.
    ''' </summary>
    Private lMonthlyCloseDetailID As Integer                '月度关帐ID
    Private strCloseYear As String                              '关帐年份
    Private strCloseMonth As String                             '关帐月份
    Private strCloseFinItem As String                           '关帐财务科目
    Private strCloseFinItemName As String                       '关帐财务科目名称
    ''' <summary>
    ''' Stored and written as a plain Integer. No code in this class branches on its value.
    ''' </summary>
    Private lCloseFinItemDRType As Integer                  '关帐财务科目借方类型
    Private lCloseCurrency As Integer                       '关帐币种
    ''' <summary>
    ''' The class stores each of these original-currency, rate and amount values exactly as set or
    ''' read. It never computes one from the others, so callers must keep them consistent.
    ''' </summary>
    Private cCloseInitOrgAmt As Decimal                      '期初帐户原币金额
    Private cCloseInitRate As Decimal                       '期初帐户汇率
    Private cCloseInitAmt As Decimal                         '期初帐户金额
    Private cCloseDRGenOrgAmt As Decimal                    '关帐当期借方发生额原币金额
    Private cCloseDRGenAmt As Decimal                        '关帐当期借方发生额金额
    Private cCloseCRGenOrgAmt As Decimal                    '关帐当期贷方发生额原币金额
    Private cCloseCRGenAmt As Decimal                        '关帐当期贷方发生额金额
    Private cCloseFinOrgAmt As Decimal                       '余额原币金额
    Private cCloseFinRate As Decimal                         '余额汇率
    Private cCloseFinAmt As Decimal                          '余额金额
    ''' <summary>
    ''' These five text dimensions follow the same pattern as the other text fields. They are
    ''' trimmed on load, quoted on save, and reset to "" by ClearData.
    ''' </summary>
    Private strCloseDepartment As String                        '部门
    Private strCloseSession As String                           '科室
    Private strCloseUser As String                              '个人
    Private strCloseCostCenter As String                        '成本中心
    Private strCloseObject As String                            '对象
    Private lFinItemProjectType As Integer                  '科目项目类型

    ''' <summary>
    '''建构函式
    ''' </summary>
    ''' <remarks></remarks>
    Sub New()
        ' Starting through ClearData puts a fresh object in New status with key -1. A SaveToDB
        ' right after construction therefore inserts a row.
        SetDefaultNew()         'Set New Object Default Data
    End Sub

    ''' <summary>
    '''设定服务器
    ''' </summary>
    ''' <param name="objSvc"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' The service is stored only while it reports a live connection. On False the previously
        ' stored G_objService stays in place, and every database method keeps using it.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If

    End Function

    ''' <summary>
    '''对象状态
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get

        Set(ByVal vsNewStatus As SysObjStatusConstants)
            ' This setter lets callers force a status without changing any data. For example,
            ' setting Update on a loaded object makes the next SaveToDB run the update, even
            ' though no property changed.
            If lObjStatus <> vsNewStatus Then
            lObjStatus = vsNewStatus
            End If
        End Set
    End Property

    ''' <summary>
    '''错误信息
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Readonly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property


    '''<summary>
    ''' 月度关帐ID
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MonthlyCloseDetailID() As Integer
        Get
            MonthlyCloseDetailID = lMonthlyCloseDetailID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters, this one does not call ChangeObjStatus. Assigning a new
            ' key to a loaded object leaves it Read, so SaveToDB writes nothing. In Update status,
            ' the key decides which row GetUpdateSQL targets.
            lMonthlyCloseDetailID = Value
        End Set
    End Property


    '<summary>
    ''' 关帐年份 
    '''</summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseYear() As String
        Get
            CloseYear = strCloseYear
        End Get
        Set(ByVal Value As String)
            ' Each setter below follows this pattern. Assigning the current value again changes
            ' nothing. A real change goes through ChangeObjStatus, which moves a Read object to
            ' Update and leaves a New object New, so it is still inserted.
            If strCloseYear <> Value Then
                strCloseYear = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐月份 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseMonth() As String
        Get
            CloseMonth = strCloseMonth
        End Get
        Set(ByVal Value As String)
            If strCloseMonth <> Value Then
                strCloseMonth = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐财务科目 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinItem() As String
        Get
            CloseFinItem = strCloseFinItem
        End Get
        Set(ByVal Value As String)
            If strCloseFinItem <> Value Then
                strCloseFinItem = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐财务科目名称 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinItemName() As String
        Get
            CloseFinItemName = strCloseFinItemName
        End Get
        Set(ByVal Value As String)
            If strCloseFinItemName <> Value Then
                strCloseFinItemName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐财务科目借方类型 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinItemDRType() As Integer
        Get
            CloseFinItemDRType = lCloseFinItemDRType
        End Get
        Set(ByVal Value As Integer)
            If lCloseFinItemDRType <> Value Then
                lCloseFinItemDRType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐币种 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseCurrency() As Integer
        Get
            CloseCurrency = lCloseCurrency
        End Get
        Set(ByVal Value As Integer)
            If lCloseCurrency <> Value Then
                lCloseCurrency = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 期初帐户原币金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseInitOrgAmt() As Decimal
        Get
            CloseInitOrgAmt = cCloseInitOrgAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseInitOrgAmt <> Value Then
                cCloseInitOrgAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 期初帐户汇率 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseInitRate() As Decimal
        Get
            CloseInitRate = cCloseInitRate
        End Get
        Set(ByVal Value As Decimal)
            If cCloseInitRate <> Value Then
                cCloseInitRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 期初帐户金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseInitAmt() As Decimal
        Get
            CloseInitAmt = cCloseInitAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseInitAmt <> Value Then
                cCloseInitAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐当期借方发生额原币金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseDRGenOrgAmt() As Decimal
        Get
            CloseDRGenOrgAmt = cCloseDRGenOrgAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseDRGenOrgAmt <> Value Then
                cCloseDRGenOrgAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐当期借方发生额金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseDRGenAmt() As Decimal
        Get
            CloseDRGenAmt = cCloseDRGenAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseDRGenAmt <> Value Then
                cCloseDRGenAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐当期贷方发生额原币金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseCRGenOrgAmt() As Decimal
        Get
            CloseCRGenOrgAmt = cCloseCRGenOrgAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseCRGenOrgAmt <> Value Then
                cCloseCRGenOrgAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 关帐当期贷方发生额金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseCRGenAmt() As Decimal
        Get
            CloseCRGenAmt = cCloseCRGenAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseCRGenAmt <> Value Then
                cCloseCRGenAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 余额原币金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinOrgAmt() As Decimal
        Get
            CloseFinOrgAmt = cCloseFinOrgAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseFinOrgAmt <> Value Then
                cCloseFinOrgAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 余额汇率 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinRate() As Decimal
        Get
            CloseFinRate = cCloseFinRate
        End Get
        Set(ByVal Value As Decimal)
            If cCloseFinRate <> Value Then
                cCloseFinRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 余额金额 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseFinAmt() As Decimal
        Get
            CloseFinAmt = cCloseFinAmt
        End Get
        Set(ByVal Value As Decimal)
            If cCloseFinAmt <> Value Then
                cCloseFinAmt = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 部门 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseDepartment() As String
        Get
            CloseDepartment = strCloseDepartment
        End Get
        Set(ByVal Value As String)
            If strCloseDepartment <> Value Then
                strCloseDepartment = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 科室 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseSession() As String
        Get
            CloseSession = strCloseSession
        End Get
        Set(ByVal Value As String)
            If strCloseSession <> Value Then
                strCloseSession = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 个人 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseUser() As String
        Get
            CloseUser = strCloseUser
        End Get
        Set(ByVal Value As String)
            If strCloseUser <> Value Then
                strCloseUser = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 成本中心 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseCostCenter() As String
        Get
            CloseCostCenter = strCloseCostCenter
        End Get
        Set(ByVal Value As String)
            If strCloseCostCenter <> Value Then
                strCloseCostCenter = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 对象 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property CloseObject() As String
        Get
            CloseObject = strCloseObject
        End Get
        Set(ByVal Value As String)
            If strCloseObject <> Value Then
                strCloseObject = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 科目项目类型 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property FinItemProjectType() As Integer
        Get
            FinItemProjectType = lFinItemProjectType
        End Get
        Set(ByVal Value As Integer)
            If lFinItemProjectType <> Value Then
                lFinItemProjectType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '<summary>
    ''' 读取资料
    ''' </summary>
    ''' <param name="lKey">Key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle

        ' With no argument the current key is reused. After loading row 42, LoadFromDB() reads row
        ' 42 again, and any unsaved property changes are replaced by the stored values.
        If lKey < 0 Then
            lKey = lMonthlyCloseDetailID
        End If

        ' A negative key returns False at once. No message is added and no data is cleared, unlike
        ' the failure path below.
        If lKey < 0 Then Return False

        LoadFromDB = False
        ' LoadDataFromDB returns False both for a missing row and for a runtime error. Either way
        ' control goes to ErrHandle, which wipes the object.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after the row was found. A failed load never leaves the
                ' object pointing at the requested key.
                lMonthlyCloseDetailID = lKey
                LoadFromDB = True
            Else
                GoTo ErrHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' Read status is the baseline. From here, a setter that changes a value moves the object
        ' to Update, and SaveToDB with no changes does nothing.
        lObjStatus = SysObjStatusConstants.ObjStatusRead   'Change objStatus to "Read Status"
        Exit Function

ErrHandle:
        ' A failed load resets every field, the key to -1 and the status to New. For example,
        ' LoadFromDB(7) with no row 7 leaves an empty object, even if another row was loaded
        ' before.
        ClearData()
        ' ErrorToString() adds the text of the current runtime error after any message set above.
        ' strErrorMsg is never reset in this class, including by ClearData, so messages from
        ' earlier failures stay in front.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function

    '<summary>
    ''' 拷贝资料
    ''' </summary>
    ''' <param name="lKey">key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A negative argument falls back to the current key. If that is also -1, as on a new or
        ' cleared object, the copy fails without a message.
        If lKey < 0 Then
            lKey = lMonthlyCloseDetailID
        End If

        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When the same key is already loaded and unchanged, the in-memory values are reused
        ' without a second query. As on the reload path, the ID is reset to -1 and the status to
        ' New, so the next SaveToDB inserts them as a new row and takes the new ID from the insert.
        If lKey = lMonthlyCloseDetailID And lObjStatus = SysObjStatusConstants.ObjStatusRead Then
            ' Object is already load it
            lMonthlyCloseDetailID = -1
            lObjStatus = SysObjStatusConstants.ObjStatusNew    'Change objStatus to "New Status"
            CopyFromDB = True
            Exit Function
        End If

        ' A copy of another key, or of a changed object, goes through LoadFromDB. A failure there
        ' clears the whole object, as described for LoadFromDB.
        CopyFromDB = LoadFromDB(lKey)
        If CopyFromDB Then
            ' The loaded values stay, but the key and status are reset. The next SaveToDB adds a
            ' new row instead of updating the source row.
            lMonthlyCloseDetailID = -1     'Change key to default new
            lObjStatus = SysObjStatusConstants.ObjStatusNew    'Change objStatus to "New Status"
        Else
            CopyFromDB = False
        End If

    End Function

    '<summary>
    ''' 储存数据
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrHandle

        ' The connection is checked before the status is examined. A disconnected object fails
        ' even in Read status, where no write would be needed.
        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            Select Case lObjStatus
                Case SysObjStatusConstants.ObjStatusNew
                    strSQL = GetInsertSQL()
                    ' GetInsertSQL leaves out MonthlyCloseDetailID, so the key comes only from the
                    ' value DB_GetInsertID returns. A result of 0 or less counts as failure. That
                    ' result is still left in lMonthlyCloseDetailID while the status stays New, so
                    ' a retry inserts again.
                    lMonthlyCloseDetailID = G_objService.DB_GetInsertID(strSQL, False)
                    If lMonthlyCloseDetailID > 0 Then
                        lObjStatus = SysObjStatusConstants.ObjStatusRead
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrHandle
                    End If
                Case SysObjStatusConstants.ObjStatusUpdate
                    ' The Where clause uses the current lMonthlyCloseDetailID. On success the
                    ' status returns to Read, so a second SaveToDB without changes writes nothing.
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.ObjStatusRead
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrHandle
                    End If
                ' Nothing changed since the load or the last save, so nothing is written and the
                ' call counts as success.
                Case SysObjStatusConstants.ObjStatusRead
                    SaveToDB = True
                ' Any other status falls here, for example a Delete value set through ObjStatus.
                ' ChangeObjStatus never moves an object out of Delete, so it stays unsaveable
                ' until the status is set again or ClearData runs.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrHandle
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False

    End Function

    '<summary>
    ''' 删除数据
    ''' </summary>
    ''' <param name="lKey">key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle
        ' The key rules match LoadFromDB: a negative argument means the current key. A
        ' still-negative key fails, with a message, before any database work.
        If lKey < 0 Then
            lKey = lMonthlyCloseDetailID
        End If
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Reading the row first makes a delete of a missing key fail, with no Delete statement
        ' sent. It also overwrites the in-memory fields with that row's stored values, though
        ' ClearData wipes them after a successful delete.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If

        If G_objService.DB_IsConnect Then
            Dim strSQL As String
            strSQL = "Delete From FinMonthlyCloseDetail Where MonthlyCloseDetailID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status becomes New right away, and ClearData below also sets key -1. After a
                ' delete, the same object can be filled and inserted as a fresh row.
                lObjStatus = SysObjStatusConstants.ObjStatusNew
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If

        ' ClearData runs only on the successful path. After a failed Delete statement, the object
        ' keeps the values just read by LoadDataFromDB.
        Call ClearData()

        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    '**********************************************************************
    ' Purpose : This function loads the fields' data from the database
    '**********************************************************************

    '<summary>
    ''' 载入数据
    ''' </summary>
    ''' <param name="lKey">key</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo ErrHandle

        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        ' The key is an Integer concatenated into the text, so the Where clause always holds a
        ' plain number.
        strSQL = "Select * From FinMonthlyCloseDetail Where MonthlyCloseDetailID= " & lKey
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)

        With rsData
            ' No matching row is not an error here. The method returns False with no message, and
            ' the caller decides whether to clear or report.
            If .EOF Then
                LoadDataFromDB = False
                .Close()
                Exit Function
            Else
                ' The return value is set before the fields are read. If a field read raises an
                ' error, ErrHandle sets it back to False, and some fields may already hold values
                ' from the new row.
                LoadDataFromDB = True
            End If
            ' Text columns go through SB_MyTrim and numeric columns through SB_MyVal. With Option
            ' Strict Off, each SB_MyVal result is converted implicitly to the Integer or Decimal
            ' type of its field. The key and status are left to the callers.
            strCloseYear = G_objService.SB_MyTrim(.Fields("CloseYear").Value)
            strCloseMonth = G_objService.SB_MyTrim(.Fields("CloseMonth").Value)
            strCloseFinItem = G_objService.SB_MyTrim(.Fields("CloseFinItem").Value)
            strCloseFinItemName = G_objService.SB_MyTrim(.Fields("CloseFinItemName").Value)
            lCloseFinItemDRType = G_objService.SB_MyVal(.Fields("CloseFinItemDRType").Value)
            lCloseCurrency = G_objService.SB_MyVal(.Fields("CloseCurrency").Value)
            cCloseInitOrgAmt = G_objService.SB_MyVal(.Fields("CloseInitOrgAmt").Value)
            cCloseInitRate = G_objService.SB_MyVal(.Fields("CloseInitRate").Value)
            cCloseInitAmt = G_objService.SB_MyVal(.Fields("CloseInitAmt").Value)
            cCloseDRGenOrgAmt = G_objService.SB_MyVal(.Fields("CloseDRGenOrgAmt").Value)
            cCloseDRGenAmt = G_objService.SB_MyVal(.Fields("CloseDRGenAmt").Value)
            cCloseCRGenOrgAmt = G_objService.SB_MyVal(.Fields("CloseCRGenOrgAmt").Value)
            cCloseCRGenAmt = G_objService.SB_MyVal(.Fields("CloseCRGenAmt").Value)
            cCloseFinOrgAmt = G_objService.SB_MyVal(.Fields("CloseFinOrgAmt").Value)
            cCloseFinRate = G_objService.SB_MyVal(.Fields("CloseFinRate").Value)
            cCloseFinAmt = G_objService.SB_MyVal(.Fields("CloseFinAmt").Value)
            strCloseDepartment = G_objService.SB_MyTrim(.Fields("CloseDepartment").Value)
            strCloseSession = G_objService.SB_MyTrim(.Fields("CloseSession").Value)
            strCloseUser = G_objService.SB_MyTrim(.Fields("CloseUser").Value)
            strCloseCostCenter = G_objService.SB_MyTrim(.Fields("CloseCostCenter").Value)
            strCloseObject = G_objService.SB_MyTrim(.Fields("CloseObject").Value)
            lFinItemProjectType = G_objService.SB_MyVal(.Fields("FinItemProjectType").Value)
            .Close()
        End With
        Exit Function

ErrHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it exists and is still open. This covers an error raised
        ' after the query returned but before the .Close() calls above.
        If Not rsData Is Nothing AndAlso rsData.State = ObjectStateEnum.adStateOpen Then rsData.Close()
        LoadDataFromDB = False
        Exit Function
    End Function


    '<summary>
    ''' 取得更新使用的SQL字串
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetUpdateSQL() As String
        Dim strCmd As String
        ' Every column except the key is written on each update, not only the changed ones. Text
        ' values are wrapped in single quotes after SB_FormatSQLString; numbers are appended
        ' unquoted. For example, CloseFinItem "1001" and currency 1 give "CloseFinItem
        ' ='1001',CloseCurrency =1,".
        strCmd = "Update FinMonthlyCloseDetail Set "

        strCmd = strCmd & "CloseYear ='" & G_objService.SB_FormatSQLString(strCloseYear) & "',"
        strCmd = strCmd & "CloseMonth ='" & G_objService.SB_FormatSQLString(strCloseMonth) & "',"
        strCmd = strCmd & "CloseFinItem ='" & G_objService.SB_FormatSQLString(strCloseFinItem) & "',"
        strCmd = strCmd & "CloseFinItemName ='" & G_objService.SB_FormatSQLString(strCloseFinItemName) & "',"
        strCmd = strCmd & "CloseFinItemDRType =" & lCloseFinItemDRType & ","
        strCmd = strCmd & "CloseCurrency =" & lCloseCurrency & ","
        strCmd = strCmd & "CloseInitOrgAmt =" & cCloseInitOrgAmt & ","
        strCmd = strCmd & "CloseInitRate =" & cCloseInitRate & ","
        strCmd = strCmd & "CloseInitAmt =" & cCloseInitAmt & ","
        strCmd = strCmd & "CloseDRGenOrgAmt =" & cCloseDRGenOrgAmt & ","
        strCmd = strCmd & "CloseDRGenAmt =" & cCloseDRGenAmt & ","
        strCmd = strCmd & "CloseCRGenOrgAmt =" & cCloseCRGenOrgAmt & ","
        strCmd = strCmd & "CloseCRGenAmt =" & cCloseCRGenAmt & ","
        strCmd = strCmd & "CloseFinOrgAmt =" & cCloseFinOrgAmt & ","
        strCmd = strCmd & "CloseFinRate =" & cCloseFinRate & ","
        strCmd = strCmd & "CloseFinAmt =" & cCloseFinAmt & ","
        strCmd = strCmd & "CloseDepartment ='" & G_objService.SB_FormatSQLString(strCloseDepartment) & "',"
        strCmd = strCmd & "CloseSession ='" & G_objService.SB_FormatSQLString(strCloseSession) & "',"
        strCmd = strCmd & "CloseUser ='" & G_objService.SB_FormatSQLString(strCloseUser) & "',"
        strCmd = strCmd & "CloseCostCenter ='" & G_objService.SB_FormatSQLString(strCloseCostCenter) & "',"
        strCmd = strCmd & "CloseObject ='" & G_objService.SB_FormatSQLString(strCloseObject) & "',"
        ' The last column has no trailing comma because the Where clause follows directly.
        strCmd = strCmd & "FinItemProjectType =" & lFinItemProjectType & ""

        ' The row is chosen only by the in-memory key. Whatever lMonthlyCloseDetailID holds at the
        ' moment decides which row SaveToDB's update changes.
        strCmd = strCmd & " Where MonthlyCloseDetailID =" & lMonthlyCloseDetailID
        GetUpdateSQL = strCmd
    End Function

    '<summary>
    ''' 取得插入使用的SQL字串
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetInsertSQL() As String
        Dim strCmd As String
        ' The column list and the value list below must stay in the same order, 22 entries each.
        ' Adding or moving a column means changing both lists together.
        strCmd = "Insert Into FinMonthlyCloseDetail ("

        strCmd = strCmd & "CloseYear,"
        strCmd = strCmd & "CloseMonth,"
        strCmd = strCmd & "CloseFinItem,"
        strCmd = strCmd & "CloseFinItemName,"
        strCmd = strCmd & "CloseFinItemDRType,"
        strCmd = strCmd & "CloseCurrency,"
        strCmd = strCmd & "CloseInitOrgAmt,"
        strCmd = strCmd & "CloseInitRate,"
        strCmd = strCmd & "CloseInitAmt,"
        strCmd = strCmd & "CloseDRGenOrgAmt,"
        strCmd = strCmd & "CloseDRGenAmt,"
        strCmd = strCmd & "CloseCRGenOrgAmt,"
        strCmd = strCmd & "CloseCRGenAmt,"
        strCmd = strCmd & "CloseFinOrgAmt,"
        strCmd = strCmd & "CloseFinRate,"
        strCmd = strCmd & "CloseFinAmt,"
        strCmd = strCmd & "CloseDepartment,"
        strCmd = strCmd & "CloseSession,"
        strCmd = strCmd & "CloseUser,"
        strCmd = strCmd & "CloseCostCenter,"
        strCmd = strCmd & "CloseObject,"
        strCmd = strCmd & "FinItemProjectType"
        strCmd = strCmd & ") Values("

        ' Values follow the same quoting rules as GetUpdateSQL: the text columns are quoted after
        ' SB_FormatSQLString, and the Integer and Decimal columns are appended bare.
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseYear) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseMonth) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseFinItem) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseFinItemName) & "',"
        strCmd = strCmd & lCloseFinItemDRType & ","
        strCmd = strCmd & lCloseCurrency & ","
        strCmd = strCmd & cCloseInitOrgAmt & ","
        strCmd = strCmd & cCloseInitRate & ","
        strCmd = strCmd & cCloseInitAmt & ","
        strCmd = strCmd & cCloseDRGenOrgAmt & ","
        strCmd = strCmd & cCloseDRGenAmt & ","
        strCmd = strCmd & cCloseCRGenOrgAmt & ","
        strCmd = strCmd & cCloseCRGenAmt & ","
        strCmd = strCmd & cCloseFinOrgAmt & ","
        strCmd = strCmd & cCloseFinRate & ","
        strCmd = strCmd & cCloseFinAmt & ","
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseDepartment) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseSession) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseUser) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseCostCenter) & "',"
        strCmd = strCmd & "'" & G_objService.SB_FormatSQLString(strCloseObject) & "',"
        strCmd = strCmd & lFinItemProjectType & ""

        strCmd = strCmd & ")"
        GetInsertSQL = strCmd
    End Function

    '<summary>
    ''' 清除内容
    ''' </summary>
    ''' <param name="bCopy">是不是拷贝</param>
    ''' <remarks></remarks>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Resetting to New status and key -1 means a cleared object is inserted, not updated, on
        ' its next save. strErrorMsg and G_objService are not touched here.
        lObjStatus = SysObjStatusConstants.ObjStatusNew       'Change objStatus to "New Status"

        lMonthlyCloseDetailID = -1         'Set to Default Key
        strCloseYear = ""
        strCloseMonth = ""
        strCloseFinItem = ""
        strCloseFinItemName = ""
        lCloseFinItemDRType = 0
        lCloseCurrency = 0
        ' Decimal fields go back to 0, Integer fields to 0 and text fields to "". After a clear,
        ' the object holds exactly these defaults until a load or the setters fill it.
        cCloseInitOrgAmt = CDec(0)
        cCloseInitRate = CDec(0)
        cCloseInitAmt = CDec(0)
        cCloseDRGenOrgAmt = CDec(0)
        cCloseDRGenAmt = CDec(0)
        cCloseCRGenOrgAmt = CDec(0)
        cCloseCRGenAmt = CDec(0)
        cCloseFinOrgAmt = CDec(0)
        cCloseFinRate = CDec(0)
        cCloseFinAmt = CDec(0)
        strCloseDepartment = ""
        strCloseSession = ""
        strCloseUser = ""
        strCloseCostCenter = ""
        strCloseObject = ""
        lFinItemProjectType = 0
    End Sub

    '<summary>
    ''' 设定为新资料状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetDefaultNew()
        ' Used by the constructor, so a new object and a cleared object start from the same
        ' defaults.
        Call ClearData()            'Default Data
    End Sub

    '<summary>
    ''' 改变物件状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChangeObjStatus()

        ' Only Read moves, to Update. New stays New so an unsaved object is still inserted, Update
        ' stays Update, and Delete is left as is.
        Select Case lObjStatus
            Case SysObjStatusConstants.ObjStatusNew
            Case SysObjStatusConstants.ObjStatusUpdate
            Case SysObjStatusConstants.ObjStatusRead
                lObjStatus = SysObjStatusConstants.ObjStatusUpdate
            Case SysObjStatusConstants.ObjStatusDelete
        End Select
    End Sub

End Class
