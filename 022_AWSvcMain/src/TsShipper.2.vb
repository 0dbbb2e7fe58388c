' Maps one row of the TsShipper table, keyed by ShipperID, onto a party record with shipper,
' consignee, notifier and agent text plus a numeric type, and tracks whether the row must be
' inserted, updated or skipped. SetService supplies a connected SysServer, then LoadFromDB or the
' setters fill the fields, and SaveToDB chooses INSERT or UPDATE from lObjStatus. Setters that
' change a value call ChangeObjStatus, which moves a loaded Normal record to Modify; the ShipperID
' and ObjStatus setters skip it. Every column is plain text or an integer, so each save is a
' single statement.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

Public Class TsShipper
    Inherits SysBaseCargo

    ''' <summary>
    ''' Selects the SaveToDB path: Create inserts, Modify updates, Normal is a no-op, and anything
    ''' else is an error.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants         '对象状态
    ''' <summary>
    ''' Failing calls append to this text, so earlier messages stay at its start.
    ''' </summary>
    Private strErrorMsg As String           '出错信息

    ''' <summary>
    ''' Stays -1 while no row is bound; it is replaced by the key returned from the insert and used
    ''' as the WHERE key for update and delete.
    ''' </summary>
    Private lShipperID As Integer
    Private strRemberCode As String
    Private strConsigneeNo As String
    Private strCustomerNo As String
    Private strShipper As String                   '客户
    Private strConsignee As String                 '收货人
    Private strNotifier As String                  '通知人
    Private strBLAgent As String                   '提单代理
    ''' <summary>
    ''' Loaded through SB_MyVal and written unquoted in both SQL statements; ClearData sets it to 0.
    ''' </summary>
    Private lShipperType As Integer                 '物主类型 0=客户,1=收货人,2=代理

    Public Sub New()
        SetDefaultNew()

    End Sub


    ''' <summary>
    ''' The service is installed only if it reports a connection; otherwise the call returns False
    ''' and the earlier G_objService remains in use.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean

        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If

    End Function


    '**
    ' * 类的对象状态
    ' * @remarks 0 新增，1 正常，2 更改, 3 删除
    ' *
    ' * @return 对象状态
'     */
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Direct assignment bypasses ChangeObjStatus, letting a caller force a state such as
            ' Modify so that the next SaveToDB issues an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '**
    ' * 返回操作时的错误信息信息
    ' * @remarks
    ' *
    ' * @return 错误信息
    ' *
'     */
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property ShipperID() As Integer
        Get
            ShipperID = lShipperID
        End Get
        Set(ByVal Value As Integer)
            ' Not tracked as a change, so a caller can set an ID and then call LoadFromDB() or
            ' Delete() with no argument to work on that row.
            lShipperID = Value
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            ' Assigning the same value is ignored, so re-assigning unchanged text to a loaded
            ' record keeps it Normal.
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            ConsigneeNo = strConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Shipper = strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Consignee = strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Notifier() As String
        Get
            Notifier = strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLAgent() As String
        Get
            BLAgent = strBLAgent
        End Get
        Set(ByVal Value As String)
            If strBLAgent <> Value Then
                strBLAgent = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '**
    ' * 
    ' * @remarks 0=委托人;1=forword,2=代理
    ' *
    ' * @return
    ' *
'     */
    Public Property ShipperType() As Integer
        Get
            ShipperType = lShipperType
        End Get
        Set(ByVal Value As Integer)
            If lShipperType <> Value Then
                lShipperType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the row for lKey, or for the current ShipperID when no key is given. Example: on a
    ''' fresh object ShipperID is -1, so LoadFromDB() returns False at once and sets no message.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandle

        If lKey < 0 Then lKey = lShipperID

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False

        If G_objService.DB_IsConnect() Then
            ' ShipperID takes the key only after the row was read; on failure the handler clears
            ' the whole object.
            If LoadDataFromDB(lKey) Then
                lShipperID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandle
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        lObjStatus = SysObjStatusConstants.SOSC_Normal      '初始化成功，将状态改为1,正常使用的状态
        Exit Function


ErrorHandle:
        ' Resets everything to a blank Create record, so unsaved edits are lost when a load fails.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False


    End Function

    ''' <summary>
    ''' Detaches the loaded data from its row by setting the ID to -1 and the state to Create, so
    ''' the next SaveToDB inserts it as a new row. Example: with record 12 loaded and still Normal,
    ''' CopyFromDB(12) skips the reread; if it was Modify, row 12 is reread first and the edits are
    ''' dropped.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lShipperID

        If lKey < 0 Then
            Return False
        End If

        If lKey = lShipperID And lObjStatus = SysObjStatusConstants.SOSC_Normal Then  '如果是同一个Key则可以不用刷新数据
            lShipperID = -1
            lObjStatus = SysObjStatusConstants.SOSC_Create
            Return True
        End If

        If Me.LoadFromDB(lKey) Then
            lShipperID = -1

            lObjStatus = SysObjStatusConstants.SOSC_Create
            Return True
        Else
            Return False
        End If

    End Function

    Public Function SaveToDB() As Boolean

        On Error GoTo ErrorHandle

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then

            Select Case lObjStatus

                Case SysObjStatusConstants.SOSC_Create  '新增
                    strSQL = GetInsertSQL()
                    ' The key returned by the INSERT replaces ShipperID; 0 or less counts as
                    ' failure and leaves the state at Create.
                    lShipperID = G_objService.DB_GetInsertID(strSQL, False)  '获取编号
                    If lShipperID > 0 Then
                        lObjStatus = SysObjStatusConstants.SOSC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.SOSC_Modify  '更新
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SOSC_Normal
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If

                Case SysObjStatusConstants.SOSC_Normal    '未改变, 不需要更新

                    SaveToDB = True
                ' A record in Delete state lands here, so it is never written back.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle
            End Select

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If


        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes by the given key or by the current ShipperID and, on success only, clears this
    ''' object to a blank Create record whichever key was passed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        '删除对象
        On Error GoTo ErrorHandle
        If lKey < 0 Then
            lKey = lShipperID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        Dim strSQL As String

        If G_objService.DB_IsConnect() Then
            strSQL = "Delete TsShipper Where ShipperID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                lObjStatus = SysObjStatusConstants.SOSC_Create
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandle
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle
        End If

        ClearData()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function

    ''' <summary>
    ''' A missing row returns False without a message. Fields are assigned directly, so no state
    ''' change fires, and LoadFromDB sets Normal afterwards.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean
        On Error GoTo ErrorHandle
        Dim rsRecordset As ADODB.Recordset

        rsRecordset = G_objService.DB_ExecSelectSQL("Select * From TsShipper Where ShipperID = " & lKey, False)

        If rsRecordset.EOF Then
            LoadDataFromDB = False
            rsRecordset.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        strRemberCode = G_objService.SB_MyTrim(rsRecordset.Fields("RemberCode").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsRecordset.Fields("ConsigneeNo").Value)
        strCustomerNo = G_objService.SB_MyTrim(rsRecordset.Fields("CustomerNo").Value)
        strShipper = G_objService.SB_MyTrim(rsRecordset.Fields("Shipper").Value)                     '客户
        strConsignee = G_objService.SB_MyTrim(rsRecordset.Fields("Consignee").Value)                 '收货人
        strNotifier = G_objService.SB_MyTrim(rsRecordset.Fields("Notifier").Value)                   '通知人
        strBLAgent = G_objService.SB_MyTrim(rsRecordset.Fields("BLAgent").Value)                     '提单代理
        lShipperType = G_objService.SB_MyVal(rsRecordset.Fields("ShipperType").Value)            '物主类型 0=委托人,1=forward,2=代理
        rsRecordset.Close()

        Exit Function

ErrorHandle:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is Nothing when the select itself failed, hence the null check before its
        ' state is tested.
        If Not rsRecordset Is Nothing AndAlso rsRecordset.State <> ADODB.ObjectStateEnum.adStateClosed Then rsRecordset.Close()
        Return False
    End Function

    ''' <summary>
    ''' Rewrites every column of the row keyed by ShipperID in one statement; strings pass through
    ''' SB_FormatSQLString and ShipperType is written as a bare number.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update TsShipper Set "

        strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "BLAgent='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        ' The last column takes no comma, so a column added after it needs one inserted here.
        strSQL = strSQL & "ShipperType=" & lShipperType & ""
        strSQL = strSQL & " Where ShipperID=" & lShipperID

        Return strSQL
    End Function

    ''' <summary>
    ''' Columns and values are listed in the same order and ShipperID is left out; its value comes
    ''' back from DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into TsShipper ("
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "BLAgent,"
        strSQL = strSQL & "ShipperType"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strSQL = strSQL & lShipperType & ""
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Public and called by the constructor, by failed loads and after Delete; it puts the object
    ''' into Create state with ID -1 and empty text.
    ''' </summary>
    Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SOSC_Create    '新增模式
        lShipperID = -1

        strRemberCode = ""
        strConsigneeNo = ""
        strCustomerNo = ""
        strShipper = ""
        strConsignee = "" '收货
        strNotifier = "" '通知人
        strBLAgent = "" '提单代理

        ' Nothing assigned to an Integer yields 0.
        lShipperType = Nothing            '0-委托人,1-forwarder, 2-提单代理

    End Sub
    '**
    ' * 初始化类为新增状态
    ' * @access Private
    ' * @return void
    ' * @remarks 设置对象为新增状态(0)
    ' *
'     */
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Normal becomes Modify: a new record must stay Create to be inserted, and Delete is kept
    ''' so that SaveToDB rejects it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SOSC_Create  '新增
                '不变
            Case SysObjStatusConstants.SOSC_Modify  '更新
                '不变
            Case SysObjStatusConstants.SOSC_Normal    '常态 不用修改
                lObjStatus = SysObjStatusConstants.SOSC_Modify
            Case SysObjStatusConstants.SOSC_Delete
                '已删除，不可以再保存
        End Select
    End Sub


End Class
