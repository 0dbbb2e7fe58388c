' Holds one row of the SvcOrderCustomer table in memory, together with a status that records
' whether the row is new, loaded unchanged, or edited since loading. Every database call goes
' through G_objService, which SetService can replace with a connected server. Property setters
' that receive a different value call ChangeObjStatus, and SaveToDB uses the resulting status to
' choose between an INSERT, an UPDATE, or no statement at all. LoadFromDB and Delete read the row
' through LoadDataFromDB, and CopyFromDB loads a row and then drops its key so that the next save
' inserts a duplicate. Failures are reported by a False return, with text collected in
' ErrorMessage, rather than by exceptions.
Option Strict Off
Option Explicit On


Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Defaults come from the constructor, so a freshly built instance is already in the NEW state with
''' key -1 and placeholder values in every column field.
''' </summary>
Public Class SvcOrderCustomer
    Inherits SysBaseCargo
    '用途：订单客户属性
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Failure paths either assign a literal message or keep the current text, then append
    ''' ErrorToString(). ClearData does not reset this field, so text from an earlier failure can
    ''' precede the text of a later one.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' SetDefaultNew calls ClearData, which leaves the new instance with status NEW and
    ''' lOrderCustomerID set to -1.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    '-----------------------Begin Add---------------------------
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '-----------------------End Add---------------------------
    '属性变量，属性声明
    Public Property ObjStatus() As SysObjStatusConstants
        Set(ByVal Value As SysObjStatusConstants)
            ' The setter writes the status directly, without ChangeObjStatus. A caller can
            ' therefore force SaveToDB's choice: setting LOADED suppresses the next save, and
            ' setting CHANGED forces an UPDATE.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
        Get
            ObjStatus = lObjStatus
        End Get

    End Property
    ''' <summary>
    ''' Returns the accumulated text described on strErrorMsg. It is only meaningful after a method
    ''' has returned False.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '属性变量，属性声明
    Private lOrderCustomerID As Int32
    ''' <summary>
    ''' Each of these fields mirrors one column of SvcOrderCustomer with the same name minus its
    ''' type prefix. LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData each list them in the
    ''' same order. Adding a column therefore means touching all four, plus a field and a property.
    ''' </summary>
    Private strCustomerNo As String
    Private strSubCustomerNo As String
    Private strContactor As String
    Private strTel As String
    Private strFax As String
    Private strAddress As String
    Private strCustomerCode As String
    Private strFixAgentNo As String
    Private strFixConsigneeNo As String
    ''' <summary>
    ''' Integer fields are reset to -1 by ClearData, not 0, so an untouched new record is inserted
    ''' with -1 in these columns.
    ''' </summary>
    Private lFixFlag As Int32
    Private lClassType As Int32
    Private strInvoHead As String
    ''' <summary>
    ''' Resets to 0 in ClearData and is written unquoted into the SQL text.
    ''' </summary>
    Private cDebitCount As Decimal
    Private strFixVessleName As String
    Private strFixVoyage As String
    ''' <summary>
    ''' After ClearData every date field holds 1900-01-01. That placeholder, not NULL, is what gets
    ''' written for a date the caller never set.
    ''' </summary>
    Private dtFixShippingDate As Date
    Private dtFixArriveDate As Date
    Private strFixCarrierNo As String
    Private strFixOrderNote As String
    Private lFixDocType As Int32
    Private lFixDocIndex As Int32
    Private strInvoHeadNo As String
    Private strTradeModeNo As String
    Private strPayWayNo As String
    Private lTranshipFlag As Int32
    Private strContactorNo As String
    Private strConsigneeNo As String
    Private strShipperNo As String
    Private strShipper As String
    Private strConsignee As String
    Private strNotifier As String
    Private lAsignType As Int32
    Private strCargoName As String
    Private strCargoNameC As String
    Private strMark As String
    Private dtOrderShippingDate As Date

    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus. Changing the key leaves
    ''' the status alone, yet it decides which row GetUpdateSQL targets and which key LoadFromDB,
    ''' CopyFromDB and Delete use by default. A value of -1 means no row.
    ''' </summary>
    Public Property OrderCustomerID() As Int32
        Set(ByVal Value As Int32)
            lOrderCustomerID = Value
        End Set
        Get
            OrderCustomerID = lOrderCustomerID
        End Get

    End Property

    Public Property CustomerNo() As String
        Set(ByVal Value As String)
            ' The inequality test keeps a LOADED object LOADED when a form writes back the value
            ' it just read. For example, if the field holds "A01" and "A01" is assigned,
            ' ChangeObjStatus is skipped and SaveToDB sends nothing. VB string comparison treats
            ' Nothing as equal to "", so assigning Nothing to an empty field also counts as no
            ' change.
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            CustomerNo = strCustomerNo
        End Get
    End Property
    Public Property SubCustomerNo() As String
        Set(ByVal Value As String)
            If strSubCustomerNo <> Value Then
                strSubCustomerNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            SubCustomerNo = strSubCustomerNo
        End Get
    End Property
    Public Property Contactor() As String
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Contactor = strContactor
        End Get
    End Property
    Public Property Tel() As String
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Tel = strTel
        End Get
    End Property
    Public Property Fax() As String
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Fax = strFax
        End Get
    End Property
    Public Property Address() As String
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Address = strAddress
        End Get
    End Property
    Public Property CustomerCode() As String
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            CustomerCode = strCustomerCode
        End Get
    End Property
    Public Property FixAgentNo() As String
        Set(ByVal Value As String)
            If strFixAgentNo <> Value Then
                strFixAgentNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixAgentNo = strFixAgentNo
        End Get
    End Property
    Public Property FixConsigneeNo() As String
        Set(ByVal Value As String)
            If strFixConsigneeNo <> Value Then
                strFixConsigneeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixConsigneeNo = strFixConsigneeNo
        End Get
    End Property
    ''' <summary>
    ''' Same compare-then-mark pattern as the string setters. Because the cleared value is -1,
    ''' assigning -1 to a freshly cleared object does not alter its status.
    ''' </summary>
    Public Property FixFlag() As Int32
        Set(ByVal Value As Int32)
            If lFixFlag <> Value Then
                lFixFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixFlag = lFixFlag
        End Get
    End Property
    Public Property ClassType() As Int32
        Set(ByVal Value As Int32)
            If lClassType <> Value Then
                lClassType = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ClassType = lClassType
        End Get
    End Property
    Public Property InvoHead() As String
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            InvoHead = strInvoHead
        End Get
    End Property
    ''' <summary>
    ''' Decimal comparison is numeric, so assigning 1.50 to a field holding 1.5 is treated as no
    ''' change and does not mark the object CHANGED.
    ''' </summary>
    Public Property DebitCount() As Decimal
        Set(ByVal Value As Decimal)
            If cDebitCount <> Value Then
                cDebitCount = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            DebitCount = cDebitCount
        End Get
    End Property
    Public Property FixVessleName() As String
        Set(ByVal Value As String)
            If strFixVessleName <> Value Then
                strFixVessleName = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixVessleName = strFixVessleName
        End Get
    End Property
    Public Property FixVoyage() As String
        Set(ByVal Value As String)
            If strFixVoyage <> Value Then
                strFixVoyage = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixVoyage = strFixVoyage
        End Get
    End Property
    ''' <summary>
    ''' Dates compare including their time part. The placeholder 1900-01-01 00:00:00 and 1900-01-01
    ''' 00:00:01 differ, so the second assignment marks a loaded object CHANGED.
    ''' </summary>
    Public Property FixShippingDate() As Date
        Set(ByVal Value As Date)
            If dtFixShippingDate <> Value Then
                dtFixShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixShippingDate = dtFixShippingDate
        End Get
    End Property
    Public Property FixArriveDate() As Date
        Set(ByVal Value As Date)
            If dtFixArriveDate <> Value Then
                dtFixArriveDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixArriveDate = dtFixArriveDate
        End Get
    End Property
    Public Property FixCarrierNo() As String
        Set(ByVal Value As String)
            If strFixCarrierNo <> Value Then
                strFixCarrierNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixCarrierNo = strFixCarrierNo
        End Get
    End Property
    Public Property FixOrderNote() As String
        Set(ByVal Value As String)
            If strFixOrderNote <> Value Then
                strFixOrderNote = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixOrderNote = strFixOrderNote
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as the other Int32 setters; the cleared value is -1.
    ''' </summary>
    Public Property FixDocType() As Int32
        Set(ByVal Value As Int32)
            If lFixDocType <> Value Then
                lFixDocType = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixDocType = lFixDocType
        End Get
    End Property
    Public Property FixDocIndex() As Int32
        Set(ByVal Value As Int32)
            If lFixDocIndex <> Value Then
                lFixDocIndex = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            FixDocIndex = lFixDocIndex
        End Get
    End Property
    Public Property InvoHeadNo() As String
        Set(ByVal Value As String)
            If strInvoHeadNo <> Value Then
                strInvoHeadNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            InvoHeadNo = strInvoHeadNo
        End Get
    End Property
    Public Property TradeModeNo() As String
        Set(ByVal Value As String)
            If strTradeModeNo <> Value Then
                strTradeModeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            TradeModeNo = strTradeModeNo
        End Get
    End Property
    Public Property PayWayNo() As String
        Set(ByVal Value As String)
            If strPayWayNo <> Value Then
                strPayWayNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            PayWayNo = strPayWayNo
        End Get
    End Property
    Public Property TranshipFlag() As Int32
        Set(ByVal Value As Int32)
            If lTranshipFlag <> Value Then
                lTranshipFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            TranshipFlag = lTranshipFlag
        End Get
    End Property
    Public Property ContactorNo() As String
        Set(ByVal Value As String)
            If strContactorNo <> Value Then
                strContactorNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ContactorNo = strContactorNo
        End Get
    End Property
    Public Property ConsigneeNo() As String
        Set(ByVal Value As String)
            If strConsigneeNo <> Value Then
                strConsigneeNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ConsigneeNo = strConsigneeNo
        End Get
    End Property
    Public Property ShipperNo() As String
        Set(ByVal Value As String)
            If strShipperNo <> Value Then
                strShipperNo = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            ShipperNo = strShipperNo
        End Get
    End Property
    Public Property Shipper() As String
        Set(ByVal Value As String)
            If strShipper <> Value Then
                strShipper = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Shipper = strShipper
        End Get
    End Property
    Public Property Consignee() As String
        Set(ByVal Value As String)
            If strConsignee <> Value Then
                strConsignee = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Consignee = strConsignee
        End Get
    End Property
    Public Property Notifier() As String
        Set(ByVal Value As String)
            If strNotifier <> Value Then
                strNotifier = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Notifier = strNotifier
        End Get
    End Property
    ''' <summary>
    ''' Same pattern as the other Int32 setters; the cleared value is -1.
    ''' </summary>
    Public Property AsignType() As Int32
        Set(ByVal Value As Int32)
            If lAsignType <> Value Then
                lAsignType = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            AsignType = lAsignType
        End Get
    End Property
    Public Property CargoName() As String
        Set(ByVal Value As String)
            If strCargoName <> Value Then
                strCargoName = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            CargoName = strCargoName
        End Get
    End Property
    Public Property CargoNameC() As String
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            CargoNameC = strCargoNameC
        End Get
    End Property
    Public Property Mark() As String
        Set(ByVal Value As String)
            If strMark <> Value Then
                strMark = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            Mark = strMark
        End Get
    End Property
    ''' <summary>
    ''' This is the last of the mapped columns, and it is also the last value in both generated SQL
    ''' statements.
    ''' </summary>
    Public Property OrderShippingDate() As Date
        Set(ByVal Value As Date)
            If dtOrderShippingDate <> Value Then
                dtOrderShippingDate = Value
                Call ChangeObjStatus()
            End If
        End Set
        Get
            OrderShippingDate = dtOrderShippingDate
        End Get
    End Property
    ''' <summary>
    ''' Reads one row into this object and marks it LOADED. Any failure clears the object
    ''' completely.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' 初始化数据
        On Error GoTo ErrProc

        ' With no argument the current key is used. After ClearData that key is -1, so the next
        ' test returns False without touching the fields or the error text.
        If lKey < 0 Then lKey = lOrderCustomerID
        If lKey < 0 Then Return False


        ' This assignment is the default result for every later Exit or fall-through that does not
        ' set True.
        LoadFromDB = False

        ' The connection is checked before reading, so a disconnected service yields a specific
        ' message instead of a recordset error.
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields itself. The key is stored only after a row was
            ' actually found, so a missing row never leaves a stale ID alongside new values.
            If LoadDataFromDB(lKey) Then
                lOrderCustomerID = lKey
                LoadFromDB = True
            Else
                ' A missing row or a read error both end in ErrProc, which wipes the object.
                GoTo ErrProc
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If
        ' LoadDataFromDB writes fields directly rather than through the setters, so no change
        ' marking happens during the load. The status is then set to LOADED explicitly.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
        Exit Function

ErrProc:
        ' Clearing on failure discards the previous contents as well. For example, an object
        ' holding row 5 that calls LoadFromDB(9), where no row 9 exists, ends up blank with key -1
        ' and status NEW.
        Call ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Turns an existing row into an unsaved template. Unlike the other public methods, it has no
    ''' error handler of its own and relies on LoadFromDB for errors.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim bResult As Boolean

        ' 是否用缺省的检索关键字
        If lKey < 0 Then lKey = lOrderCustomerID
        ' The only early exit that leaves the object untouched.
        If lKey < 0 Then Return False

        ' 判断是否对象重读
        If (lKey = lOrderCustomerID) And (lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED) Then
            ' If this object already holds row lKey unchanged from the database, no reread is
            ' needed. As on the reload path, the ID is cleared to -1 and the status switched to NEW,
            ' so the next SaveToDB inserts a copy.
            lOrderCustomerID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW

            Return True
        End If

        ' 再次加载
        bResult = LoadFromDB(lKey)

        ' LoadFromDB has set the key and LOADED. Resetting them here makes the next SaveToDB
        ' insert a new row. For example, CopyFromDB(12) followed by SaveToDB creates a new row
        ' with row 12's values and stores the new ID.
        If bResult Then
            lOrderCustomerID = -1
            lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW

            Return True
        End If

        ' Reached only when LoadFromDB failed, which has already cleared the object.
        Return False
    End Function
    ''' <summary>
    ''' Writes the object according to its status and returns True when the database matches the
    ''' object afterwards.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' 初始化数据
        On Error GoTo ErrProc

        Dim strSQL As String

        ' Without a connection nothing is attempted, and the status and fields stay as they were.
        If G_objService.DB_IsConnect Then
            ' NEW produces an INSERT, CHANGED an UPDATE, and LOADED needs nothing. UNAVAILABLE, or
            ' any other value, is refused.
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                    strSQL = GetInsertSQL()
                    ' The returned value is stored before it is checked. On a failed insert the
                    ' key therefore holds that value, not -1, while the status stays NEW, so
                    ' calling SaveToDB again attempts another INSERT.
                    lOrderCustomerID = G_objService.DB_GetInsertID(strSQL, False)

                    ' Only a positive ID counts as success; zero or a negative value is treated as
                    ' a failed insert.
                    If lOrderCustomerID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo ErrProc
                    End If

                Case SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED
                    ' The UPDATE targets lOrderCustomerID. On failure the status stays CHANGED, so
                    ' a later SaveToDB retries the same update.
                    strSQL = GetUpdateSQL()

                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_LOADED

                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrProc
                    End If

                ' Saving an unmodified loaded object sends no SQL at all.
                Case SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                    Return True

                ' UNAVAILABLE is deliberately not saved, and ChangeObjStatus never moves an object
                ' out of that state.
                Case Else
                    strErrorMsg = "当前对象状态错误!"

                    GoTo ErrProc
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If

        Exit Function
' Unlike LoadFromDB, this handler does not clear the data, so the caller's edits survive a failed
' save.
ErrProc:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Removes a row by key, or by the object's own key when no argument is given. On success the
    ''' object is left blank.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        ' 初始化数据
        On Error GoTo ErrProc

        Dim strSQL As String

        If lKey < 0 Then lKey = lOrderCustomerID
        ' This branch returns before any database access. Its message is set without ErrorToString
        ' being appended.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' 是否数据库里的数据

        If Not LoadDataFromDB(lKey) Then
            ' A missing row or a read error ends here before any delete is issued. A successful
            ' read also replaces this object's field values with that row's, even when lKey is not
            ' this object's own ID, so the key follows them.
            strErrorMsg = "LoadDataFromDB错误!"

            Return False
        End If
        ' The key is taken from the argument only after the row has been confirmed to exist.
        lOrderCustomerID = lKey

        If G_objService.DB_IsConnect Then
            ' The integer key is concatenated directly into the statement.
            strSQL = "Delete From SvcOrderCustomer Where OrderCustomerID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The status becomes NEW here, and ClearData below resets it to NEW again,
                ' together with key -1 and the placeholder values.
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrProc
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrProc
        End If


        ' After a successful delete the object is an empty new record, so a following SaveToDB
        ' inserts a blank row rather than restoring the deleted one.
        Call ClearData()

        Exit Function
' No clearing happens on this path. After a failed delete the object keeps the values loaded from
' row lKey, with that key, while its status remains whatever it was before the call.
ErrProc:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False

    End Function
    ''' <summary>
    ''' Runs SELECT * for one key and copies every column into the fields, bypassing the setters.
    ''' The key and status are left for the caller to set, and no row means False with nothing
    ''' changed.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        ' 设置错误处理
        On Error GoTo LoadDataFromDBErr

        Dim rsTmp As Recordset
        Dim strSQL As String

        ' The Int32 key is concatenated straight into the query text.
        strSQL = "Select * From SvcOrderCustomer Where OrderCustomerID= " & lKey
        rsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        ' The recordset is closed on the empty path too, before leaving.
        If rsTmp.EOF Then
            LoadDataFromDB = False
            rsTmp.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each column is read by name, so a renamed or missing column raises an error that lands
        ' in the handler below. Text goes through SB_MyTrim, numbers through SB_MyVal, and dates
        ' through DB_MyDate.
        strCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("CustomerNo").Value)
        strSubCustomerNo = G_objService.SB_MyTrim(rsTmp.Fields("SubCustomerNo").Value)
        strContactor = G_objService.SB_MyTrim(rsTmp.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(rsTmp.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(rsTmp.Fields("Fax").Value)
        strAddress = G_objService.SB_MyTrim(rsTmp.Fields("Address").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomerCode").Value)
        strFixAgentNo = G_objService.SB_MyTrim(rsTmp.Fields("FixAgentNo").Value)
        strFixConsigneeNo = G_objService.SB_MyTrim(rsTmp.Fields("FixConsigneeNo").Value)
        ' With Option Strict Off, the SB_MyVal result is converted implicitly to Int32 here, and
        ' to Decimal for DebitCount.
        lFixFlag = G_objService.SB_MyVal(rsTmp.Fields("FixFlag").Value)
        lClassType = G_objService.SB_MyVal(rsTmp.Fields("ClassType").Value)
        strInvoHead = G_objService.SB_MyTrim(rsTmp.Fields("InvoHead").Value)
        cDebitCount = G_objService.SB_MyVal(rsTmp.Fields("DebitCount").Value)
        strFixVessleName = G_objService.SB_MyTrim(rsTmp.Fields("FixVessleName").Value)
        strFixVoyage = G_objService.SB_MyTrim(rsTmp.Fields("FixVoyage").Value)
        ' Both date columns of the Fix group, and OrderShippingDate, go through DB_MyDate.
        dtFixShippingDate = G_objService.DB_MyDate(rsTmp.Fields("FixShippingDate").Value)
        dtFixArriveDate = G_objService.DB_MyDate(rsTmp.Fields("FixArriveDate").Value)
        strFixCarrierNo = G_objService.SB_MyTrim(rsTmp.Fields("FixCarrierNo").Value)
        strFixOrderNote = G_objService.SB_MyTrim(rsTmp.Fields("FixOrderNote").Value)
        lFixDocType = G_objService.SB_MyVal(rsTmp.Fields("FixDocType").Value)
        lFixDocIndex = G_objService.SB_MyVal(rsTmp.Fields("FixDocIndex").Value)
        strInvoHeadNo = G_objService.SB_MyTrim(rsTmp.Fields("InvoHeadNo").Value)
        strTradeModeNo = G_objService.SB_MyTrim(rsTmp.Fields("TradeModeNo").Value)
        strPayWayNo = G_objService.SB_MyTrim(rsTmp.Fields("PayWayNo").Value)
        lTranshipFlag = G_objService.SB_MyVal(rsTmp.Fields("TranshipFlag").Value)
        strContactorNo = G_objService.SB_MyTrim(rsTmp.Fields("ContactorNo").Value)
        strConsigneeNo = G_objService.SB_MyTrim(rsTmp.Fields("ConsigneeNo").Value)
        strShipperNo = G_objService.SB_MyTrim(rsTmp.Fields("ShipperNo").Value)
        strShipper = G_objService.SB_MyTrim(rsTmp.Fields("Shipper").Value)
        strConsignee = G_objService.SB_MyTrim(rsTmp.Fields("Consignee").Value)
        strNotifier = G_objService.SB_MyTrim(rsTmp.Fields("Notifier").Value)
        lAsignType = G_objService.SB_MyVal(rsTmp.Fields("AsignType").Value)
        strCargoName = G_objService.SB_MyTrim(rsTmp.Fields("CargoName").Value)
        strCargoNameC = G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
        strMark = G_objService.SB_MyTrim(rsTmp.Fields("Mark").Value)
        dtOrderShippingDate = G_objService.DB_MyDate(rsTmp.Fields("OrderShippingDate").Value)
        ' The recordset is closed as soon as all fields have been copied, before the normal exit.
        rsTmp.Close()

        Exit Function

' Fields assigned before an error keep their new values, so the object can be partly overwritten.
' LoadFromDB clears it afterwards; Delete just returns False.
LoadDataFromDBErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' rsTmp is Nothing if the select itself failed, hence the check before closing.
        If Not rsTmp Is Nothing AndAlso rsTmp.State = ObjectStateEnum.adStateOpen Then rsTmp.Close()
        LoadDataFromDB = False
    End Function
    ''' <summary>
    ''' Builds an UPDATE that rewrites every column, not just the ones that changed. Text is wrapped
    ''' in quotes after SB_FormatSQLString, numbers are unquoted, and dates are quoted in yyyy-MM-dd
    ''' HH:mm:ss form.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strSQL As String

        strSQL = "Update SvcOrderCustomer Set "
        strSQL = strSQL & "CustomerNo ='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "SubCustomerNo ='" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        strSQL = strSQL & "Contactor ='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "Tel ='" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "Fax ='" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "Address ='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "CustomerCode ='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "FixAgentNo ='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "FixConsigneeNo ='" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        ' Integers are concatenated as plain numbers. For example, a cleared lFixFlag of -1 yields
        ' "FixFlag =-1,".
        strSQL = strSQL & "FixFlag =" & lFixFlag & ","
        strSQL = strSQL & "ClassType =" & lClassType & ","
        strSQL = strSQL & "InvoHead ='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "DebitCount =" & cDebitCount & ","
        strSQL = strSQL & "FixVessleName ='" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        strSQL = strSQL & "FixVoyage ='" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        ' A placeholder date produces "FixShippingDate ='1900-01-01 00:00:00',".
        strSQL = strSQL & "FixShippingDate ='" & Format$(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FixArriveDate ='" & Format$(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FixCarrierNo ='" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        strSQL = strSQL & "FixOrderNote ='" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        strSQL = strSQL & "FixDocType =" & lFixDocType & ","
        strSQL = strSQL & "FixDocIndex =" & lFixDocIndex & ","
        strSQL = strSQL & "InvoHeadNo ='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL = strSQL & "TradeModeNo ='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "PayWayNo ='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & "TranshipFlag =" & lTranshipFlag & ","
        strSQL = strSQL & "ContactorNo ='" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "ConsigneeNo ='" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "ShipperNo ='" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "Shipper ='" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "Consignee ='" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "Notifier ='" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & "AsignType =" & lAsignType & ","
        strSQL = strSQL & "CargoName ='" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "CargoNameC ='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "Mark ='" & G_objService.SB_FormatSQLString(strMark) & "',"
        ' As the final column, it carries no trailing comma before the WHERE clause.
        strSQL = strSQL & "OrderShippingDate ='" & Format$(dtOrderShippingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        'No Parent and no other condition

        strSQL = strSQL & " Where OrderCustomerID =" & lOrderCustomerID

        ' The WHERE clause uses lOrderCustomerID. With the key at -1 the statement targets no
        ' existing row.
        GetUpdateSQL = strSQL

    End Function
    ''' <summary>
    ''' Builds an INSERT for every mapped column except OrderCustomerID, which is left for the
    ''' database to assign and is returned through DB_GetInsertID in SaveToDB.
    ''' </summary>
    Private Function GetInsertSQL() As String

        Dim strSQL As String

        strSQL = "Insert Into SvcOrderCustomer ("
        strSQL = strSQL & "CustomerNo,"
        strSQL = strSQL & "SubCustomerNo,"
        strSQL = strSQL & "Contactor,"
        strSQL = strSQL & "Tel,"
        strSQL = strSQL & "Fax,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "FixAgentNo,"
        strSQL = strSQL & "FixConsigneeNo,"
        strSQL = strSQL & "FixFlag,"
        strSQL = strSQL & "ClassType,"
        strSQL = strSQL & "InvoHead,"
        strSQL = strSQL & "DebitCount,"
        strSQL = strSQL & "FixVessleName,"
        strSQL = strSQL & "FixVoyage,"
        strSQL = strSQL & "FixShippingDate,"
        strSQL = strSQL & "FixArriveDate,"
        strSQL = strSQL & "FixCarrierNo,"
        strSQL = strSQL & "FixOrderNote,"
        strSQL = strSQL & "FixDocType,"
        strSQL = strSQL & "FixDocIndex,"
        strSQL = strSQL & "InvoHeadNo,"
        strSQL = strSQL & "TradeModeNo,"
        strSQL = strSQL & "PayWayNo,"
        strSQL = strSQL & "TranshipFlag,"
        strSQL = strSQL & "ContactorNo,"
        strSQL = strSQL & "ConsigneeNo,"
        strSQL = strSQL & "ShipperNo,"
        strSQL = strSQL & "Shipper,"
        strSQL = strSQL & "Consignee,"
        strSQL = strSQL & "Notifier,"
        strSQL = strSQL & "AsignType,"
        strSQL = strSQL & "CargoName,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "Mark,"
        strSQL = strSQL & "OrderShippingDate"
        ' The values below must appear in exactly the same order as the column names above,
        ' because the statement is matched by position.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        strSQL = strSQL & lFixFlag & ","
        strSQL = strSQL & lClassType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        ' The Decimal is converted with CStr; the update path uses & concatenation for the same
        ' value.
        strSQL = strSQL & CStr(cDebitCount) & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        strSQL = strSQL & "'" & Format$(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & Format$(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        strSQL = strSQL & lFixDocType & ","
        strSQL = strSQL & lFixDocIndex & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        strSQL = strSQL & lTranshipFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContactorNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsigneeNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipperNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strShipper) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConsignee) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNotifier) & "',"
        strSQL = strSQL & lAsignType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMark) & "',"
        ' Last value, without a comma; the closing parenthesis follows.
        strSQL = strSQL & "'" & Format$(dtOrderShippingDate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function
    ''' <summary>
    ''' Resets the object to an unsaved blank record without touching the database. It also serves
    ''' as the failure cleanup for LoadFromDB and the post-delete reset.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Status and key are reset first, so the object is treated as a new record regardless of
        ' its previous state.
        lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_NEW
        lOrderCustomerID = -1
        strCustomerNo = ""
        strSubCustomerNo = ""
        strContactor = ""
        strTel = ""
        strFax = ""
        strAddress = ""
        strCustomerCode = ""
        strFixAgentNo = ""
        strFixConsigneeNo = ""
        ' -1 is the cleared value for every Int32 column, while DebitCount uses 0.
        lFixFlag = -1
        lClassType = -1
        strInvoHead = ""
        cDebitCount = 0
        strFixVessleName = ""
        strFixVoyage = ""
        ' With Option Strict Off, the string literal is converted implicitly to a Date value.
        dtFixShippingDate = "1900-01-01"
        dtFixArriveDate = "1900-01-01"
        strFixCarrierNo = ""
        strFixOrderNote = ""
        lFixDocType = -1
        lFixDocIndex = -1
        strInvoHeadNo = ""
        strTradeModeNo = ""
        strPayWayNo = ""
        lTranshipFlag = -1
        strContactorNo = ""
        strConsigneeNo = ""
        strShipperNo = ""
        strShipper = ""
        strConsignee = ""
        strNotifier = ""
        lAsignType = -1
        strCargoName = ""
        strCargoNameC = ""
        strMark = ""
        dtOrderShippingDate = "1900-01-01"

    End Sub
    ''' <summary>
    ''' Called only from the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()

        Call ClearData()

    End Sub
    ''' <summary>
    ''' Only LOADED moves, to CHANGED. NEW stays NEW so an edited new object is still inserted,
    ''' CHANGED stays CHANGED, and UNAVAILABLE stays UNAVAILABLE so SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 根据不同状态改变到不同的状态

        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_OBJ_STATUS_NEW

            Case SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED

            ' This is the single transition; it is what makes SaveToDB choose an UPDATE.
            Case SysObjStatusConstants.SYS_OBJ_STATUS_LOADED
                lObjStatus = SysObjStatusConstants.SYS_OBJ_STATUS_CHANGED
            Case SysObjStatusConstants.SYS_OBJ_STATUS_UNAVAILABLE

        End Select
    End Sub
End Class
