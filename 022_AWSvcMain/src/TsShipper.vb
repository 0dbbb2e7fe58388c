' Maps one TsShipper row, keyed by ShipperID, to an object holding seven text fields and one
' integer type. Setters that change a value move an Original object to Update through
' ChangeObjStatus, LoadFromDB fills the fields through LoadDataFromDB and marks them Original, and
' SaveToDB inserts or updates according to that status using SQL text built by GetInsertSQL and
' GetUpdateSQL. A connected server must be given to SetService before any database method is used.
' The load, save and delete methods return False on failure and add text to ErrorMessage instead
' of raising.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsShipper
    Inherits SysBaseCargo
    ''' <summary>
    ''' SaveToDB reads this to choose its action: Add inserts, Update updates, Original writes
    ''' nothing, and any other value fails.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants

    ''' <summary>
    ''' Not reset by ClearData; the error handlers append ErrorToString() to what it already holds.
    ''' </summary>
    Private strErrorMsg As String 'error message

    ''' <summary>
    ''' -1 means not yet stored. SaveToDB sets it from the insert result, and ClearData and
    ''' CopyFromDB put it back to -1 so the next save inserts.
    ''' </summary>
    Private lShipperID As Integer '客商内部ID
    Private strRemberCode As String '代码
    Private strConsigneeNo As String '报关行代码
    Private strCustomerNo As String '关联客户编号
    Private strShipper As String '托运人
    Private strConsignee As String '收货人
    Private strNotifier As String '通知人
    Private strBLAgent As String '提单代理
    Private lShipperType As Integer '客商属性

    ''' <summary>
    ''' Begins as an empty Add object, so setting the properties and calling SaveToDB inserts a new
    ''' row.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        SetDefaultNew()
    End Sub

    '设置服务端
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' G_objService is replaced only by a server that is already connected; otherwise it keeps
        ' its earlier value.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    '重新取得状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Direct assignment skips ChangeObjStatus, so a caller can force what the next
            ' SaveToDB does.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '取得错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    '取得客商内部ID
    Public Property ShipperID() As Integer
        Get
            ShipperID = lShipperID
        End Get
        Set(ByVal Value As Integer)
            ' Changing the key does not change the status; it only changes which row key-less
            ' LoadFromDB, CopyFromDB and Delete calls use and which row GetUpdateSQL targets.
            lShipperID = Value
        End Set
    End Property

    '代码
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            ' Assigning an equal value is ignored, so an Original object stays Original and
            ' SaveToDB has nothing to write.
            If strRemberCode <> Value Then
                strRemberCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '报关行代码
    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '关联客户编号
    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '托运人
    Public Property Shipper() As String
        Get
            Shipper = strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '收货人
    Public Property Consignee() As String
        Get
            Consignee = strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '通知人
    Public Property Notifier() As String
        Get
            Notifier = strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '提单代理
    Public Property BLAgent() As String
        Get
            BLAgent = strBLAgent
        End Get
        Set(ByVal Value As String)
            If strBLAgent <> Value Then
                strBLAgent = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '客商属性
    Public Property ShipperType() As Integer
        Get
            ShipperType = lShipperType
        End Get
        Set(ByVal Value As Integer)
            If lShipperType <> Value Then
                lShipperType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ' 按关键码读取对象信息 
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        ' A negative argument falls back to the current ID; if that is negative too, the method
        ' returns False with the fields and message untouched.
        If lKey < 0 Then
            lKey = lShipperID
        End If

        '如果没有给要求调入记录的关键码
        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        LoadFromDB = False

        '连接数据库
        If G_objService.DB_IsConnect Then
            ' A missing row or a read error jumps to L1, which resets all fields through
            ' ClearData.
            If LoadDataFromDB(lKey) Then
                lShipperID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Only reached after a successful read, so the loaded values count as the stored state.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Original

Exit Function
L1:
        Call ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
End Function

    '从数据库复制内容
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' There are three outcomes. No key gives False. If this row is already loaded and
        ' unchanged, it becomes Add without a reread and its ID is set to -1. Otherwise the row
        ' is loaded and its ID set to -1. Either success makes the next
        ' SaveToDB insert a copy.
        If lKey < 0 Then
            lKey = lShipperID
        End If

        '如果没有给要求调入记录的关键码
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        ElseIf lKey = lShipperID And lObjStatus = SysObjStatusConstants.SysObjStatus_Original Then
            '如果以前已装入且状态正常
            lShipperID = -1
            ' The held values already match the stored row, so no reread is needed before turning
            ' them into a new record.
            lObjStatus = SysObjStatusConstants.SysObjStatus_Add
            CopyFromDB = True
            Exit Function
        ElseIf LoadFromDB(lKey) Then
            lShipperID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatus_Add
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    '把对象信息存入数据库
    Public Function SaveToDB() As Boolean

        ' Every writing path ends in Original status, so two calls in a row write once; failures
        ' leave the status unchanged.
        On Error GoTo L1

        '先查是否连接?如果没有，返回出错信息
        If G_objService.DB_IsConnect Then
            Dim strSql As String
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatus_Add
                    strSql = GetInsertSQL()
                    ' The value returned for the insert becomes the key, and anything not above
                    ' zero counts as failure while staying in ShipperID.
                    lShipperID = G_objService.DB_GetInsertID(strSql, False)
                    If lShipperID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Original
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatus_Update
                    strSql = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatus_Original
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing changed since the last load or save, so this succeeds with no database
                ' call.
                Case SysObjStatusConstants.SysObjStatus_Original
                    SaveToDB = True
                ' Delete and any other status are rejected with a message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If


Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ' 从数据库中删除指定编号对象的信息
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        If lKey < 0 Then
            lKey = lShipperID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' The row is deleted by the key given, even when it differs from ShipperID, yet on
            ' success the object is still cleared.
            Dim strSql As String = "Delete TsShipper Where ShipperID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                lObjStatus = SysObjStatusConstants.SysObjStatus_Add
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Runs only after the delete succeeds, leaving an empty Add object; a failure keeps the
        ' fields.
        Call ClearData(False)

Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '从数据库调入对象信息
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        ' Fills every field except the ID from one row; the caller sets the ID and the status.
        ' lKey is passed ByRef but only read.
        On Error GoTo L0

        Dim rsTmp As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select * From TsShipper Where ShipperID = " & lKey, False)

        ' No matching row returns False with no field changed.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        ' Fields are set in turn, so an error part way leaves some overwritten until LoadFromDB
        ' clears them.
        strRemberCode = G_objService.SB_MyTrim(rsTmp.Fields("RemberCode").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("CustomerNo").Value)
        strShipper = G_objService.SB_MyTrim(rsTmp.Fields("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(rsTmp.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(rsTmp.Fields("Notifier").Value)
        strBLAgent = G_objService.SB_MyTrim(rsTmp.Fields("BLAgent").Value)
        lShipperType = G_objService.SB_MyVal(rsTmp.Fields("ShipperType").Value)
        rsTmp.Close()

Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The Nothing test covers a failure inside DB_ExecSelectSQL, when no recordset exists to
        ' close.
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        LoadDataFromDB = False
    End Function

    '取得更新SQL
    Private Function GetUpdateSQL() As String
        ' Sets every column except the key; text goes through SB_FormatSQLString inside single
        ' quotes and the integer type is inlined.
        Dim strSql As String = "Update TsShipper Set "
        strSql = strSql & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSql = strSql & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSql = strSql & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSql = strSql & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSql = strSql & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSql = strSql & "BLAgent='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSql = strSql & "ShipperType=" & lShipperType & ""
        ' The WHERE clause uses the current lShipperID, so in Update status it must still be the
        ' loaded row's key.
        strSql = strSql & " Where ShipperID=" & lShipperID
        GetUpdateSQL = strSql
    End Function

    '取得插入SQL
    Private Function GetInsertSQL() As String
        ' Column names and values must stay in the same order; ShipperID is omitted because
        ' SaveToDB takes the key from DB_GetInsertID.
        Dim strSql As String = "Insert Into TsShipper ("
        strSql = strSql & "RemberCode,"
        strSql = strSql & "ConsigneeNo,"
        strSql = strSql & "CustomerNo,"
        strSql = strSql & "Shipper,"
        strSql = strSql & "Consignee,"
        strSql = strSql & "Notifier,"
        strSql = strSql & "BLAgent,"
        strSql = strSql & "ShipperType"
        strSql = strSql & ") Values("
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSql = strSql & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSql = strSql & "" & lShipperType & ""
        strSql = strSql & ")"
        GetInsertSQL = strSql
    End Function

    ' 重新设置对象的数据成员的初值
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        ' Resets to a new Add object with no key; strErrorMsg and G_objService keep their values.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Add 'reset objStatus
        lShipperID = -1 '客商内部ID
        strRemberCode = "" '代码
        strConsigneeNo = "" '报关行代码
        strCustomerNo = "" '关联客户编号
        strShipper = "" '托运人
        strConsignee = "" '收货人
        strNotifier = "" '通知人
        strBLAgent = "" '提单代理
        lShipperType = 0 '客商属性

    End Sub

    ' 赋予一个新对象缺省的数据成员值
    Private Sub SetDefaultNew()
        '设置新对象的缺省值.

        Call ClearData()

    End Sub

    '改变对象的状态，如果是“原始”则改成“修改”，其他的不变
    Private Sub ChangeObjStatus()
        ' Leaving Add unchanged lets a new object be filled through the setters and still be
        ' inserted by SaveToDB.
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_Add
                '新增状态不用改
            Case SysObjStatusConstants.SysObjStatus_Update
                '更新状态不用改
            Case SysObjStatusConstants.SysObjStatus_Original
                lObjStatus = SysObjStatusConstants.SysObjStatus_Update
            Case SysObjStatusConstants.SysObjStatus_Delete
                '删除状态不可改
        End Select
    End Sub
End Class
