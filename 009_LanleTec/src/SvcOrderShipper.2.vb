' Holds one shipping-party record (shipper, consignee and notifiers with their numbers, consignee
' contact, phone and tax number, agent, sign type) in memory and moves it to and from the
' SvcOrderShipper table through G_objService, which SetService must set before any database call.
' A status field drives persistence: the constructor and ClearData set it to New, a successful
' load sets it to Update, and each data setter other than OrderShipperID turns Update into Change
' when the value really differs. SaveToDB reads that status to choose an INSERT, an UPDATE or no
' work, and after an insert it links the new key to an order bill. Failures append text to a
' message read through ErrorMessage.
Imports CalvoBex.SysConst
Imports CalvoBex.SysBaseCargo

Public Class SvcOrderShipper
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state read by SaveToDB: New means no row yet, Update means the fields match the
    ''' stored row, and Change means a setter has altered them since the last load or save.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Error paths add the runtime error text to what is already here, and no method in this class
    ''' resets it, so earlier messages stay at the front.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' -1 marks a record with no row; ClearData and both copy paths set it, and a successful insert
    ''' replaces it with the database key.
    ''' </summary>
    Private lOrderShipperID As Integer 'PK 唯一编号

    Private strConsigneeNo As String '货信号
    Private strShipperNo As String '发货人证件号
    Private strNotifierNo As String '通知人证件号
    Private strShipper As String '发货人
    Private strConsignee As String '收货人
    Private strNotifier As String '通知人
    Private lAsignType As Integer '签发类型预留

    Private strBLAgent As String '无单代理人 NULL
    Private strConsigneePerson As String '收货人联系人 NULL
    Private strConsigneeTel As String '收货人电话 NULL
    Private strConsigneeTax As String '收货人税号 NULL
    Private strNotifier2 As String '多个通知人 NULL

    '--------------------------------------------------------
    '功能：设置数据服务
    '段落：                                          过程名：SetService
    '
    '教学：
    '入参：       objSvc    数据服务（业务本身不复生成）
    '出参：                           返回：True/False
    '************ 全局影响：无
    '************ 错误：No
    '************ 该层逻辑：公共
    '************ 被下列过程调用：
    '************ 调用下列过程：
    '************ 程序码：
    '--------------------------------------------------------
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' The service is stored only when it reports a live connection; on False, G_objService
        ' keeps whatever it held before.
        If objSvc.DB_IsConnect Then

            G_objService = objSvc
            Return True

        Else

            Return False

        End If

    End Function


    '################################################################################################################
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            ' Assigns directly without ChangeObjStatus, so a caller can force a state, for example
            ' Change to make the next SaveToDB run an UPDATE.
            If lObjStatus = vNewValue Then Exit Property
            lObjStatus = vNewValue
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OrderShipperID() As Integer
        Get
            Return lOrderShipperID
        End Get
        Set(ByVal Value As Integer)
            ' Does not mark the record changed; setting it and then calling LoadFromDB() with no
            ' key loads that row.
            lOrderShipperID = Value
        End Set
    End Property

    Public Property ConsigneeNo() As String
        Get
            Return strConsigneeNo
        End Get
        Set(ByVal Value As String)
            ' An equal value returns before ChangeObjStatus, so writing the same text back leaves
            ' an Update record alone and SaveToDB then does no database work. With VB's = on
            ' strings, Nothing and "" count as equal.
            If strConsigneeNo = Value Then Exit Property
            strConsigneeNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Shipper() As String
        Get
            Return strShipper
        End Get
        Set(ByVal Value As String)
            If strShipper = Value Then Exit Property
            strShipper = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Consignee() As String
        Get
            Return strConsignee
        End Get
        Set(ByVal Value As String)
            If strConsignee = Value Then Exit Property
            strConsignee = Value
            Call ChangeObjStatus()
        End Set
    End Property
    Public Property Notifier() As String
        Get
            Return strNotifier
        End Get
        Set(ByVal Value As String)
            If strNotifier = Value Then Exit Property
            strNotifier = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property AsignType() As Integer
        Get
            Return lAsignType
        End Get
        Set(ByVal Value As Integer)
            If lAsignType = Value Then Exit Property
            lAsignType = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property BLAgent() As String
        Get
            Return strBLAgent
        End Get
        Set(ByVal Value As String)
            If strBLAgent = Value Then Exit Property
            strBLAgent = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ShipperNo() As String
        Get
            Return strShipperNo
        End Get
        Set(ByVal Value As String)
            If strShipperNo = Value Then Exit Property
            strShipperNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property NotifierNo() As String
        Get
            Return strNotifierNo
        End Get
        Set(ByVal Value As String)
            If strNotifierNo = Value Then Exit Property
            strNotifierNo = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneePerson() As String
        Get
            Return strConsigneePerson
        End Get
        Set(ByVal Value As String)
            If strConsigneePerson = Value Then Exit Property
            strConsigneePerson = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeTel() As String
        Get
            Return strConsigneeTel
        End Get
        Set(ByVal Value As String)
            If strConsigneeTel = Value Then Exit Property
            strConsigneeTel = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property ConsigneeTax() As String
        Get
            Return strConsigneeTax
        End Get
        Set(ByVal Value As String)
            If strConsigneeTax = Value Then Exit Property
            strConsigneeTax = Value
            Call ChangeObjStatus()
        End Set
    End Property

    Public Property Notifier2() As String
        Get
            Return strNotifier2
        End Get
        Set(ByVal Value As String)
            If strNotifier2 = Value Then Exit Property
            strNotifier2 = Value
            Call ChangeObjStatus()
        End Set
    End Property

    ''' <summary>
    ''' Returns False at once, with no message and no data cleared, when both the argument and the
    ''' current ID are negative.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo labErrH

        Dim blnTmp As Boolean

        ' The default -1 falls back to the current key: with lOrderShipperID 57, LoadFromDB()
        ' reads row 57.
        If lKey < 0 Then lKey = lOrderShipperID
        If lKey < 0 Then Return False
        blnTmp = False

        'DBUT-查询标准资料
        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB returns False both for a missing row and for a runtime error, and
            ' either way the handler below wipes the object.
            If LoadDataFromDB(lKey) Then

                lOrderShipperID = lKey
                blnTmp = True

            Else

                GoTo labErrH

            End If

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo labErrH

        End If

        ' Only reached after a successful read; setting Update here means later setter calls flip
        ' the record to Change.
        lObjStatus = SysObjStatusConstants.enuSysObjUpdate

        Return blnTmp

labErrH:

        ' Clearing leaves a blank New object with ID -1 instead of a half-filled one tied to the
        ' requested key.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()

        Return False

    End Function

    ''' <summary>
    ''' Loads a row as a template for a new record: the fields stay filled but the ID becomes -1 and
    ''' the status New, so SaveToDB inserts a separate row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim blnTmp As Boolean

        If lKey < 0 Then lKey = lOrderShipperID
        If lKey < 0 Then Return False

        ' The same row is already loaded, so it is not read again. As on the reload path, the ID
        ' drops to -1 and the status to New, so the next SaveToDB inserts a copy.
        If lKey = lOrderShipperID And lObjStatus = SysObjStatusConstants.enuSysObjUpdate Then

            lOrderShipperID = -1
            lObjStatus = SysObjStatusConstants.enuSysObjNew
            Return True

        End If

        ' Any other case reads the row again. Example: the object holds row 12 in Change state;
        ' CopyFromDB(12) skips the shortcut, LoadFromDB(12) replaces the edited fields with the
        ' stored ones, then the ID drops to -1.
        blnTmp = LoadFromDB(lKey)

        If blnTmp = True Then

            lOrderShipperID = -1
            lObjStatus = SysObjStatusConstants.enuSysObjNew
            Return True

        Else

            Return False

        End If

    End Function

    '--------------------------------------------------------
    '功能：依照状态保存
    '段落：                                          过程名：SaveToDB
    '
    '教学：
    '入参：
    '出参：                         返回：True/False
    '************ 全局影响：------------
    '************ 错误：No
    '************ 该层逻辑：此段落的公共部分
    '************ 被下列过程调用：公共
    '************ 调用下列过程：
    '************ 程序码：
    '--------------------------------------------------------
    Public Function SaveToDB(ByVal lFromType As Integer, ByVal lBillKey As Integer) As Boolean
        ' lFromType and lBillKey are used only when a new row is inserted, to link it to the bill;
        ' Change and Update records ignore them.
        On Error GoTo labErrH

        Dim blnTmp As Boolean

        'DBUT-检查连接
        If G_objService.DB_IsConnect Then

            Dim strTmp As String

            Select Case lObjStatus

                Case SysObjStatusConstants.enuSysObjNew

                    strTmp = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and gives back the key; only a value above
                    ' zero counts as success, anything else goes to the insert error.
                    lOrderShipperID = G_objService.DB_GetInsertID(strTmp, False)

                    If lOrderShipperID > 0 Then

                        ' The status becomes Update before the link step, so if linking fails the
                        ' function returns False while the row exists and the object already holds
                        ' its key; a later SaveToDB call then returns True without inserting or
                        ' linking again.
                        lObjStatus = SysObjStatusConstants.enuSysObjUpdate
                        blnTmp = True

                        ' The statement from GetSetIDsString, built from lFromType, the shipper ID
                        ' constant, lBillKey and the new key, runs as an update; a False result is
                        ' reported as an order-link error.
                        If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SvcIDOrderBillConstants.enuSvcOrderShipperID, lBillKey, lOrderShipperID), False) Then
                            strErrorMsg = "关联订单错误!"
                            GoTo labErrH
                        End If

                    Else


                        strErrorMsg = "新增数据错误!"
                        GoTo labErrH

                    End If

                Case SysObjStatusConstants.enuSysObjChange

                    strTmp = GetUpdateSQL()
                    ' The WHERE clause uses lOrderShipperID, so a Change record must still carry
                    ' the key from its load or insert.
                    If G_objService.DB_ExecUpdateSQL(strTmp, False) Then

                        lObjStatus = SysObjStatusConstants.enuSysObjUpdate
                        blnTmp = True

                    Else

                        strErrorMsg = "更新数据错误!"
                        GoTo labErrH

                    End If

                ' Nothing was edited since the last load or save, so the call succeeds without
                ' touching the database.
                Case SysObjStatusConstants.enuSysObjUpdate

                    blnTmp = True

                ' Delete status, or any other value forced through ObjStatus, is refused.
                Case Else

                    strErrorMsg = "当前对象状态错误!"
                    GoTo labErrH

            End Select

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo labErrH

        End If

        Return blnTmp

labErrH:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    '--------------------------------------------------------
    '功能：删除
    '段落：                                          过程名：Delete
    '
    '教学：
    '入参：              lKey    编号
    '出参：                         返回：True/False
    '************ 全局影响：没有返回信息
    '************ 错误：No
    '************ 该层逻辑：此段落的公共部分
    '************ 被下列过程调用：公共
    '************ 调用下列过程：
    '************ 程序码：
    '--------------------------------------------------------
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo labErrH

        Dim blnTmp As Boolean
        Dim strTmp As String

        ' With no argument the current ID is used; passing another key deletes that row yet still
        ' clears this object afterwards.
        If lKey < 0 Then lKey = lOrderShipperID
        If lKey < 0 Then

            Delete = False

            strErrorMsg = "请输入编号!"
            Return Delete

        End If

        blnTmp = False

        If G_objService.DB_IsConnect Then

            ' The key is a VB integer joined straight into the statement text.
            strTmp = "Delete SvcOrderShipper Where OrderShipperID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strTmp, False) Then

                lObjStatus = SysObjStatusConstants.enuSysObjNew

                blnTmp = True

            Else

                strErrorMsg = "删除数据错误!"
                GoTo labErrH

            End If

            blnTmp = True

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo labErrH

        End If

        ' Runs only after a successful delete, so the object no longer carries the removed row's
        ' key or fields.
        Call ClearData()

        Return blnTmp

labErrH:

        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function

    ''' <summary>
    ''' Fills the fields straight from the first matching row, bypassing the property setters so the
    ''' status is not touched; the ID and status are set afterwards by LoadFromDB.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo labErrH

        Dim rstTmp As ADODB.Recordset = Nothing
        Dim strSQL As String

        strSQL = "Select * From SvcOrderShipper Where OrderShipperID = " & lKey

        rstTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        With rstTmp

            ' No matching row closes the recordset and returns False without adding an error
            ' message.
            If .EOF Then

                LoadDataFromDB = False
                .Close()
                Exit Function

            Else

                LoadDataFromDB = True

            End If

            ' Each column passes through the G_objService conversion helpers before it is stored
            ' in its field.
            strConsigneeNo = G_objService.SB_MyTrim(.Fields("ConsigneeNo").Value)
            strShipper = G_objService.SB_MyTrim(.Fields("Shipper").Value)
            strConsignee = G_objService.SB_MyTrim(.Fields("Consignee").Value)
            strNotifier = G_objService.SB_MyTrim(.Fields("Notifier").Value)
            ' AsignType is converted by SB_MyVal and then narrowed to Integer with CInt.
            lAsignType = CInt(G_objService.SB_MyVal(.Fields("AsignType").Value))
            strBLAgent = G_objService.SB_MyTrim(.Fields("BLAgent").Value)
            strShipperNo = G_objService.SB_MyTrim(.Fields("ShipperNo").Value)
            strNotifierNo = G_objService.SB_MyTrim(.Fields("NotifierNo").Value)
            strConsigneePerson = G_objService.SB_MyTrim(.Fields("ConsigneePerson").Value)
            strConsigneeTel = G_objService.SB_MyTrim(.Fields("ConsigneeTel").Value)
            strConsigneeTax = G_objService.SB_MyTrim(.Fields("ConsigneeTax").Value)
            strNotifier2 = G_objService.SB_MyTrim(.Fields("Notifier2").Value)

            .Close()

        End With

        Exit Function

labErrH:

        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was created and is still open, so an error raised
        ' before or after Close does not fail again here.
        If Not rstTmp Is Nothing AndAlso rstTmp.State <> ADODB.ObjectStateEnum.adStateClosed Then rstTmp.Close()
        Return False

    End Function

    ''' <summary>
    ''' Text columns are quoted and passed through SB_FormatSQLString, while AsignType goes in as a
    ''' bare number; with lOrderShipperID 12 the statement ends in Where OrderShipperID=12.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmp As String

        strTmp = "Update SvcOrderShipper Set "
        strTmp = strTmp & "ConsigneeNo='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strTmp = strTmp & "Shipper='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strTmp = strTmp & "Consignee='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strTmp = strTmp & "Notifier='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strTmp = strTmp & "AsignType=" & lAsignType & ","
        strTmp = strTmp & "BLAgent='" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strTmp = strTmp & "ShipperNo='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strTmp = strTmp & "NotifierNo='" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strTmp = strTmp & "ConsigneePerson='" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strTmp = strTmp & "ConsigneeTel='" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strTmp = strTmp & "ConsigneeTax='" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strTmp = strTmp & "Notifier2='" & G_objService.SB_FormatSQLString(strNotifier2) & "'"
        strTmp = strTmp & " Where OrderShipperID=" & lOrderShipperID

        GetUpdateSQL = strTmp

    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same order, 12 items each; OrderShipperID
    ''' is left out because the database supplies the key that DB_GetInsertID returns.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmp As String

        strTmp = "Insert Into SvcOrderShipper ("
        strTmp = strTmp & "ConsigneeNo,"
        strTmp = strTmp & "Shipper,"
        strTmp = strTmp & "Consignee,"
        strTmp = strTmp & "Notifier,"
        strTmp = strTmp & "AsignType,"
        strTmp = strTmp & "BLAgent,"
        strTmp = strTmp & "ShipperNo,"
        strTmp = strTmp & "NotifierNo,"
        strTmp = strTmp & "ConsigneePerson,"
        strTmp = strTmp & "ConsigneeTel,"
        strTmp = strTmp & "ConsigneeTax,"
        strTmp = strTmp & "Notifier2"
        strTmp = strTmp & ") Values("
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strTmp = strTmp & lAsignType & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strBLAgent) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNotifierNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strConsigneePerson) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strConsigneeTel) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strConsigneeTax) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strNotifier2) & "'"
        strTmp = strTmp & ")"

        GetInsertSQL = strTmp

    End Function

    ''' <summary>
    ''' With bCopy True the text fields are kept, but the ID still becomes -1, the status New and
    ''' AsignType 0, so a loaded record turns into an unsaved copy that loses only its sign type.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        If bCopy = False Then
            strConsigneeNo = ""
            strShipper = ""
            strConsignee = ""
            strNotifier = ""

            strBLAgent = ""
            strShipperNo = ""
            strNotifierNo = ""
            strConsigneePerson = ""
            strConsigneeTel = ""
            strConsigneeTax = ""
            strNotifier2 = ""
        End If

        lObjStatus = SysObjStatusConstants.enuSysObjNew

        lOrderShipperID = -1
        lAsignType = 0

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only Update moves to Change; a New record stays New so it is still inserted, and Change and
    ''' Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()

        Select Case lObjStatus

            Case SysObjStatusConstants.enuSysObjNew

                '不需要更新

            Case SysObjStatusConstants.enuSysObjChange

                '不需要更新

            Case SysObjStatusConstants.enuSysObjUpdate

                lObjStatus = SysObjStatusConstants.enuSysObjChange

            Case SysObjStatusConstants.enuSysObjDelete

                '不需要更新

        End Select

    End Sub

    '-------------------------------------------------------------------------
    Public Sub New()

        ' A fresh object starts with empty text fields, AsignType 0, ID -1 and status New, so its
        ' first SaveToDB inserts.
        Call SetDefaultNew()

    End Sub


End Class
