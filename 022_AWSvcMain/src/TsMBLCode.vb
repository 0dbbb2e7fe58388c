' Holds one row of the TsMBLCode table in private fields and moves it to and from the database
' through the shared channel G_objService, which SetService sets. A status field tracks the row's
' lifecycle: ClearData makes it new, loading or saving makes it selected, and the data property
' setters (other than CodeID) turn selected into modified when a value really changes. SaveToDB
' reads that status to choose between insert, update or doing nothing. CopyFromDB turns a loaded
' row into a new one for duplication, AddCode bulk-inserts a numbered range using the current
' fields as a template, and UseIt marks an unused code as used directly in the table. Failures
' return False and append text to ErrorMessage.
Option Strict Off
Option Explicit On 

Public Class TsMBLCode
    Inherits CalvoBex.SysBaseCargo
    '==================结构内部变量============================
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Only ever assigned or appended to in this class; ClearData does not reset it, so text from
    ''' earlier failed calls stays in front of newer messages.
    ''' </summary>
    Private strErrorMsg As String  '出错信息
    ''' <summary>
    ''' -1 after ClearData means the object has no table row; SaveToDB replaces it with the ID
    ''' returned by the insert, and LoadFromDB with the key it read.
    ''' </summary>
    Private lCodeID As Integer '编号ID(自动增加)
    Private lCodeType As Integer '编号类型0:组号    1:二维码编号
    Private strMstCode As String '母编号
    Private strSubCode As String '二维码编号

    ''' <summary>
    ''' UseIt changes 0 to 1 in the table only; ClearData, and therefore every row AddCode creates,
    ''' starts at 0.
    ''' </summary>
    Private lUseFlag As Integer '使用标志：0:未使用　1:已使用　2:废弃编号
    Private lStatusType As Integer '表示记录的当前状态： 0：录入开始　1：录入完成
    ''' <summary>
    ''' ClearData sets both dates to 1900-01-01 as the empty value, and the insert and update
    ''' statements write that value out as is.
    ''' </summary>
    Private dtMakingDate As Date '生成时间
    Private strMakingPersonNo As String '生成人员
    Private dtUseDate As Date '使用时间
    Private strUsePersonNo As String '使用人员
    Private strUseNote As String '使用目的
    Private strDepartmentNo As String '分项
    Private strCarrierNo As String '车辆
    Private strWareHouseNo As String '场库

    ''' <summary>
    ''' Stores the channel only when it reports a live connection; every database method here goes
    ''' through G_objService, so a connected channel has to be set before any of them is called. On
    ''' False the earlier channel, if any, stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        '提供服务器通道
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    'Property Procedures来自外部的存取内部变量的方法
    '==================类初始化和类结束========================
    Public Sub New()
        ' A fresh object therefore starts as S0_New with CodeID -1, so saving it without loading
        ' anything inserts a new row.
        SetDefaultNew() '初始化类内部变量(设置变量的缺省值)
    End Sub

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        '设置或返回内部变量(用户修改(改变)内部变量的值)
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Bypasses ChangeObjStatus, so a caller can force any state, e.g. S0_New to make
            ' SaveToDB insert the current values as another row.
            If lObjStatus <> Value Then
                lObjStatus = Value '改变内部状态变量的值
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        '只读属性　ErrorMessage (错误信息)
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '===================属性定义============================
    Public Property CodeID() As Integer
        '获取或设置编号ID(自动增加)
        Get
            CodeID = lCodeID
        End Get
        Set(ByVal Value As Integer)
            ' Does not call ChangeObjStatus, so pointing a loaded object at another ID does not
            ' mark it modified; a later update uses the new ID in its Where clause.
            lCodeID = Value
        End Set
    End Property

    Public Property CodeType() As Integer
        '获取或设置0:组号        1:二维码编号
        Get
            CodeType = lCodeType
        End Get
        Set(ByVal Value As Integer)
            ' Assigning a value equal to the current one leaves the status untouched, so
            ' re-setting loaded values does not cause an update; the other data setters follow the
            ' same pattern.
            If lCodeType <> Value Then
                lCodeType = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property MstCode() As String
        '获取或设置母编号
        Get
            MstCode = strMstCode
        End Get
        Set(ByVal Value As String)
            If strMstCode <> Value Then
                strMstCode = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property SubCode() As String
        '获取或设置二维码编号
        Get
            SubCode = strSubCode
        End Get
        Set(ByVal Value As String)
            If strSubCode <> Value Then
                strSubCode = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property UseFlag() As Integer
        '获取或设置使用标志：0:未使用　1:已使用　2:废弃编号（一般为打印坏了，作为废物保存着）
        Get
            UseFlag = lUseFlag
        End Get
        Set(ByVal Value As Integer)
            If lUseFlag <> Value Then
                lUseFlag = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property StatusType() As Integer
        '获取或设置表示记录的当前状态： 0：录入开始　1：录入完成
        Get
            StatusType = lStatusType
        End Get

        Set(ByVal Value As Integer)
            If lStatusType <> Value Then
                lStatusType = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        '获取或设置生成时间
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        '获取或设置生成人员
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property UseDate() As Date
        '获取或设置使用时间
        Get
            UseDate = dtUseDate
        End Get
        Set(ByVal Value As Date)
            If dtUseDate <> Value Then
                dtUseDate = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property UsePersonNo() As String
        '获取或设置使用人员
        Get
            UsePersonNo = strUsePersonNo
        End Get
        Set(ByVal Value As String)
            If strUsePersonNo <> Value Then
                strUsePersonNo = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property UseNote() As String
        '获取或设置使用目的
        Get
            UseNote = strUseNote
        End Get
        Set(ByVal Value As String)
            If strUseNote <> Value Then
                strUseNote = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        '获取或设置分项编号
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property CarrierNo() As String
        '获取或设置车辆编号
        Get
            CarrierNo = strCarrierNo
        End Get
        Set(ByVal Value As String)
            If strCarrierNo <> Value Then
                strCarrierNo = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        '获取或设置场库编号
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal Value As String)
            If strWareHouseNo <> Value Then
                strWareHouseNo = Value
                ChangeObjStatus() '如果不相等则改变对象状态
            End If
        End Set
    End Property
    '===================方法定义============================
    '与数据库联结的方法
    '===========================================================
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '参数: lKey 为对象在数据库内的主关键字
        '    : 根据缺省属性读取对象
        Dim bResult As Boolean

        On Error GoTo LoadFromDB_Err
        ' With no argument the key comes from the current CodeID, so a cleared object (-1) returns
        ' False here.
        If lKey < 0 Then
            lKey = lCodeID  '获取缺省key
        End If

        '如果lKey还小于0，返回
        If lKey < 0 Then
            ' This early exit neither clears the object nor sets a message, unlike the failure
            ' path below.
            LoadFromDB = False
            Exit Function
        End If

        bResult = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) = True Then
                ' LoadDataFromDB does not read the ID column, so the ID is taken from the key only
                ' after a successful read.
                lCodeID = lKey
                bResult = True '成功返回
            Else
                GoTo LoadFromDB_Err
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadFromDB_Err
        End If
        ' Marking the row as selected lets the setters flip it to modified, so a later SaveToDB
        ' updates rather than inserts.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK '数据读入成功,设置对象状态为数据已经输入(并没有修改)
        LoadFromDB = bResult
        Exit Function

LoadFromDB_Err:
        ' Any failure, including a key with no matching row, resets the object to a new empty
        ' record, so no values from before the call survive.
        Me.ClearData() '清空所有数据
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '功能: 设置主键，同时将数据库其他数据读入到对象
        '返回: True:读取数据成功  False:失败
        '参数: lKey: 主键
        If lKey < 0 Then
            lKey = lCodeID '获取缺省主关键字
        End If

        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lCodeID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK Then
            lCodeID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S0_New '数据读入成功,设置对象状态为新增(准备增加到数据库)
            CopyFromDB = True
        ElseIf Me.LoadFromDB(lKey) = True Then
            ' With ID -1 and status S0_New the next SaveToDB inserts a duplicate of the read row
            ' under a new ID.
            lCodeID = -1    '设置对象主关键字为没有定义，使用copy 的数据
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S0_New '数据读入成功,设置对象状态为新增(准备增加到数据库)
            CopyFromDB = True
        Else
            ' LoadFromDB has already cleared the object by the time this branch runs.
            CopyFromDB = False
        End If
    End Function

    '保存记录到数据库
    Public Function SaveToDB() As Boolean
        '保存记录到数据库
        Dim strSQL As String
        Dim bResult As Boolean

        On Error GoTo SaveToDB_Err
        If Not G_objService.DB_IsConnect Then '如果没有联结上
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDB_Err
        End If

        Select Case lObjStatus '判断内部状态变量
            Case CalvoBex.SysConst.SysObjStatusConstants.S0_New   '新增记录
                strSQL = GetInsertSQL()
                ' The value from DB_GetInsertID becomes the ID; only a positive value counts as
                ' success, and on failure lCodeID keeps that returned value while the status stays
                ' S0_New.
                lCodeID = G_objService.DB_GetInsertID(strSQL, False)
                If lCodeID > 0 Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK '数据读入成功,设置对象状态为数据已经输入(并没有修改)
                    bResult = True
                Else
                    strErrorMsg = "新增数据错误!"
                    GoTo SaveToDB_Err
                End If
            Case CalvoBex.SysConst.SysObjStatusConstants.S3_Modified  '修改记录
                ' The update's Where clause uses lCodeID, so the row changed is the one whose ID
                ' is in memory.
                strSQL = GetUpdateSQL()
                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK '数据读入成功,设置对象状态为数据已经输入(并没有修改)
                    bResult = True
                Else
                    strErrorMsg = "更新数据错误!"
                    GoTo SaveToDB_Err
                End If

            ' A loaded row with no changes sends nothing and reports success.
            Case CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK  '表示当前对象状态为"数据已经存入(准备)" (没有修改)
                '已存入数据库　没有修改对用户的操作不作处理
                bResult = True
            ' Reached by S1_NewOK or any other status; within this class only the ObjStatus setter
            ' can produce S1_NewOK.
            Case Else
                strErrorMsg = "当前对象状态错误!"
                GoTo SaveToDB_Err
        End Select
        SaveToDB = bResult
        Exit Function
' Unlike LoadFromDB, a failed save keeps the object's data and status, so the caller can correct
' and retry.
SaveToDB_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '功能:删除数据库中相应记录
        '参数: lKey: 主键值,如果没有设置读取对象主键的缺省值

        Dim bResult As Boolean
        Dim strSQL As String


        On Error GoTo Delete_Err
        '获取缺省值
        If lKey < 0 Then
            lKey = lCodeID
        End If
        ' A negative explicit key with a cleared object falls here and sets a message without
        ' touching the database.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        '删除数据
        bResult = False
        If G_objService.DB_IsConnect Then
            ' The key is an Integer joined into the statement, so only a number reaches the Where
            ' clause; the row is removed by this key even if it differs from the loaded object's
            ' ID.
            strSQL = "Delete TsMBLCode Where CodeID= " & lKey   '建立删除语句
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S0_New '设置对象状态为新增
                bResult = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo Delete_Err
            End If
            bResult = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo Delete_Err
        End If
        ' After a successful delete the object is cleared whichever key was deleted, leaving a new
        ' empty record.
        Me.ClearData() ' 清空所有数据
        Return bResult

' On failure the object's data is kept and only the message grows.
Delete_Err:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads one row by ID into every field except lCodeID and lObjStatus, which are left to the
    ''' caller. A missing row returns False with no message added; a query or conversion error
    ''' appends the error text and closes the recordset if it is still open.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        '功能:直接从数据库读取数据(主键值为第一个参数)到对象的内部变量
        '参数: lKey:对象主关键字(ID)
        Dim bResult As Boolean
        Dim rcd As ADODB.Recordset

        On Error GoTo LoadDataFromDB_Err
        rcd = G_objService.DB_ExecSelectSQL("Select * From TsMBLCode Where CodeID = " & lKey, False)  '执行查询SQL,得到Recordset(记录集)

        If rcd.EOF Then
            rcd.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        bResult = True
        ' Each column passes through the service's SB_MyVal, SB_MyTrim or DB_MyDate conversion
        ' rather than being assigned directly.
        lCodeType = G_objService.SB_MyVal(rcd.Fields("CodeType").Value)
        strMstCode = G_objService.SB_MyTrim(rcd.Fields("MstCode").Value)
        strSubCode = G_objService.SB_MyTrim(rcd.Fields("SubCode").Value)
        lUseFlag = G_objService.SB_MyVal(rcd.Fields("UseFlag").Value)
        lStatusType = G_objService.SB_MyVal(rcd.Fields("StatusType").Value)
        dtMakingDate = G_objService.DB_MyDate(rcd.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rcd.Fields("MakingPersonNo").Value)
        dtUseDate = G_objService.DB_MyDate(rcd.Fields("UseDate").Value)
        strUsePersonNo = G_objService.SB_MyTrim(rcd.Fields("UsePersonNo").Value)
        strUseNote = G_objService.SB_MyTrim(rcd.Fields("UseNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rcd.Fields("DepartmentNo").Value)
        strCarrierNo = G_objService.SB_MyTrim(rcd.Fields("CarrierNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(rcd.Fields("WareHouseNo").Value)
        rcd.Close()
        LoadDataFromDB = bResult
        Exit Function

LoadDataFromDB_Err:

        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rcd Is Nothing AndAlso rcd.State <> ADODB.ObjectStateEnum.adStateClosed Then rcd.Close()
        LoadDataFromDB = False
    End Function
    'End DB Function 
    '========================================================
    Private Function GetUpdateSQL() As String

        ' 创建更新记录的SQL语句
        Dim strSQL As String

        ' Built by concatenation: text values pass through SB_FormatSQLString and are quoted,
        ' numbers are unquoted, and dates are quoted in yyyy-MM-dd HH:mm:ss form, so ClearData's
        ' default becomes '1900-01-01 00:00:00'. Every column except CodeID is rewritten, so all
        ' fields must hold their intended values before an update.
        strSQL = "Update TsMBLCode Set "
        strSQL = strSQL & "CodeType=" & lCodeType & ","
        strSQL = strSQL & "MstCode='" & G_objService.SB_FormatSQLString(strMstCode) & "',"
        strSQL = strSQL & "SubCode='" & G_objService.SB_FormatSQLString(strSubCode) & "',"
        strSQL = strSQL & "UseFlag=" & lUseFlag & ","
        strSQL = strSQL & "StatusType=" & lStatusType & ","
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "UseDate='" & Format(dtUseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "UsePersonNo='" & G_objService.SB_FormatSQLString(strUsePersonNo) & "',"
        strSQL = strSQL & "UseNote='" & G_objService.SB_FormatSQLString(strUseNote) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "CarrierNo='" & G_objService.SB_FormatSQLString(strCarrierNo) & "'"

        strSQL = strSQL & " Where CodeID=" & lCodeID
        GetUpdateSQL = strSQL
    End Function

    Private Function GetInsertSQL() As String
        ' 创建插入新记录的SQL语句

        Dim strSQL As String

        ' CodeID is not listed; SaveToDB takes the new ID from DB_GetInsertID. Columns and values
        ' are matched by position, so both lists must keep the same order, including DepartmentNo
        ' before UseNote.
        strSQL = "Insert Into TsMBLCode ("
        strSQL = strSQL & "CodeType,"
        strSQL = strSQL & "MstCode,"
        strSQL = strSQL & "SubCode,"
        strSQL = strSQL & "UseFlag,"
        strSQL = strSQL & "StatusType,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "UseDate,"
        strSQL = strSQL & "UsePersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "UseNote,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "CarrierNo"
        strSQL = strSQL & ") Values("


        strSQL = strSQL & lCodeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMstCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubCode) & "',"
        strSQL = strSQL & lUseFlag & ","
        strSQL = strSQL & lStatusType & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtUseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUsePersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUseNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCarrierNo) & "'"

        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets every data field, sets the ID to -1 and the status to S0_New so the next SaveToDB
    ''' inserts; ErrorMessage is left untouched.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        'Clear and initialize variable
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S0_New
        lCodeID = -1
        lCodeType = 0
        strMstCode = ""
        strSubCode = ""
        lUseFlag = 0
        lStatusType = 0
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtUseDate = CDate("1900-01-01")
        strUsePersonNo = ""
        strDepartmentNo = ""
        strUseNote = ""
        strCarrierNo = ""
        strWareHouseNo = ""

    End Sub

    Private Sub SetDefaultNew()
        ClearData() '初始化所有变量为无定义状态
    End Sub

    ''' <summary>
    ''' Only S2_SelectOK changes, to S3_Modified; a new object stays S0_New so its edits are still
    ''' inserted, and every other status is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '功能:如果当前状态为"查询"修改为"修改"状态
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.S0_New
                '新增记录 无需要处理
            Case CalvoBex.SysConst.SysObjStatusConstants.S3_Modified
                '修改记录 无需要处理
            Case CalvoBex.SysConst.SysObjStatusConstants.S2_SelectOK
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.S3_Modified
            Case CalvoBex.SysConst.SysObjStatusConstants.S1_NewOK
                '已存入数据库　没有修改对用户的操作不作处理
        End Select

    End Sub

    Public Function AddCode(ByVal strFromCode As String, ByVal strToCode As String) As Boolean
        '自动生成编号
        Dim strInitCode As String
        Dim bResult As Boolean
        Dim lCodeCnt As Integer
        Dim i As Integer


        '检查起始编号和结束编号一致
        If strFromCode.Length <> strToCode.Length Then
            strErrorMsg = "起始编号和结束编号长度必须一致!"
            AddCode = False
            Exit Function
        End If

        strInitCode = ""
        ' Longer codes are split into a fixed prefix and a 9-character tail; e.g. AB000000001 to
        ' AB000000010 has length 11, prefix AB, and tails 000000001 and 000000010, which are what
        ' the service helpers work on. Codes of 9 characters or fewer are used whole with an empty
        ' prefix.
        If strFromCode.Length > 9 Then
            If Left(strFromCode, strFromCode.Length - 9) <> Left(strToCode, strToCode.Length - 9) Then
                strErrorMsg = "起始编号和结束编号前位" & strFromCode.Length - 9 & "必须一致!"
                AddCode = False
                Exit Function
            Else
                strInitCode = Left(strFromCode, strFromCode.Length - 9)
                strFromCode = Right(strFromCode, 9)
                strToCode = Right(strToCode, 9)
            End If

        End If


        bResult = False
        ' The range size comes from the service's SB_GetTwoStringSubstractCount on the tails and
        ' is checked against 10000 before any row is written, so an oversized range inserts
        ' nothing.
        lCodeCnt = G_objService.SB_GetTwoStringSubstractCount(strFromCode, strToCode)

        If lCodeCnt > 10000 Then
            strErrorMsg = "增加编号数量不能超过10000个!"
            AddCode = False
        Else
            Dim lTmpCodeType As Integer
            Dim strTmpSubCode, strTmpDepartmentNo, strTmpCarrierNo, strTmpWareHouseNo As String

            ' The template fields are saved first because ClearData in each iteration wipes them;
            ' UseFlag, StatusType, UseDate, UsePersonNo and UseNote come from ClearData's
            ' defaults, not from this object.
            lTmpCodeType = lCodeType
            strTmpSubCode = strSubCode
            strTmpDepartmentNo = strDepartmentNo
            strTmpCarrierNo = strCarrierNo
            strTmpWareHouseNo = strWareHouseNo

            ' If the count is zero or negative the loop does not run, and AddCode returns False.
            ' AddCode returns True only if every SaveToDB succeeds. strErrorMsg keeps growing across
            ' failed saves. After the loop the object holds the last generated code.
            For i = 0 To lCodeCnt - 1
                ' ClearData also resets the status to S0_New and the ID to -1, so each SaveToDB
                ' below inserts a new row instead of updating the previous one.
                Me.ClearData()
                lCodeType = lTmpCodeType
                strSubCode = strTmpSubCode
                strDepartmentNo = strTmpDepartmentNo
                strCarrierNo = strTmpCarrierNo
                strWareHouseNo = strTmpWareHouseNo

                ' The first row (i = 0) gets the prefix plus the starting tail advanced by zero,
                ' each later row the tail advanced by i.
                strMstCode = strInitCode & G_objService.SB_AddStringCount(strFromCode, i)
                dtMakingDate = Now()
                strMakingPersonNo = G_objService.LG_GetParaStr(CalvoBex.SysConst.enumETypeParaStrID.G_IDCurrentUserNo)
                ' VB And does not short-circuit, so SaveToDB runs for every code even after an
                ' earlier failure; the i = 0 term makes the first pass take SaveToDB's result
                ' alone and ignore bResult's initial False.
                bResult = SaveToDB() And (i = 0 Or bResult)
            Next
            AddCode = bResult
        End If
    End Function

    ''' <summary>
    ''' Marks an unused row as used (UseFlag 1, the database server's GetDate() time, the current
    ''' user) directly in the table, matching on CodeID for lType 0, MstCode for 1 and SubCode for
    ''' 2. Any other lType, or a non-numeric value for type 0, returns False with no message, and
    ''' the object's own fields and status are never changed.
    ''' </summary>
    Public Function UseIt(ByVal lType As Integer, ByVal strValue As String) As Boolean
        Dim strSQL As String
        Dim strSQLUpdate As String
        Dim rcd As ADODB.Recordset
        Dim lCodeValue As Long


        Select Case lType
            Case 0
                If Not Long.TryParse(strValue, lCodeValue) Then
                    UseIt = False
                    Exit Function
                End If
                ' The select first checks that at least one unused row matches; if none does,
                ' nothing is updated and False is returned.
                strSQL = "Select CodeID from TsMBLCode Where UseFlag=0 and (CodeID=" & lCodeValue & ")"
                ' The update repeats the UseFlag=0 filter, so a row already marked used is not
                ' stamped again; when matching on MstCode or SubCode, every unused matching row is
                ' updated.
                strSQLUpdate = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(CalvoBex.SysConst.enumETypeParaStrID.G_IDCurrentUserNo)) & "' Where UseFlag=0 and (CodeID=" & lCodeValue & ")"
            Case 1
                strSQL = "Select CodeID from TsMBLCode Where UseFlag=0 and (MstCode='" & G_objService.SB_FormatSQLString(strValue) & "')"
                strSQLUpdate = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(CalvoBex.SysConst.enumETypeParaStrID.G_IDCurrentUserNo)) & "' Where UseFlag=0 and (MstCode='" & G_objService.SB_FormatSQLString(strValue) & "')"
            Case 2
                strSQL = "Select CodeID from TsMBLCode Where UseFlag=0 and (SubCode='" & G_objService.SB_FormatSQLString(strValue) & "')"
                strSQLUpdate = "Update TsMBLCode Set UseFlag=1,UseDate=GetDate(),UsePersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(CalvoBex.SysConst.enumETypeParaStrID.G_IDCurrentUserNo)) & "' Where UseFlag=0 and (SubCode='" & G_objService.SB_FormatSQLString(strValue) & "')"
            Case Else
                UseIt = False
                Exit Function
        End Select

        ' There is no On Error handler here, so an exception from the query or update reaches the
        ' caller instead of becoming a False return.
        rcd = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not rcd.EOF Then
            rcd.Close()
            ' The result is whatever DB_ExecUpdateSQL reports for the update, not a count of rows
            ' marked.
            UseIt = G_objService.DB_ExecUpdateSQL(strSQLUpdate, False)
        Else
            rcd.Close()
            UseIt = False
        End If

    End Function
End Class
