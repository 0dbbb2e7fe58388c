' Keeps one service-order customer record in memory and moves it to and from the SvcOrderCustomer
' table through the shared G_objService connection. A caller first hands over a connected service
' with SetService. It then reads a row with LoadFromDB or CopyFromDB, edits it through the
' properties, and writes it back with SaveToDB or Delete. The field lObjStatus ties these steps
' together: ClearData starts it at create, a successful load sets exist, the data setters move
' exist to changed, and SaveToDB picks an insert, an update or nothing from it. LoadFromDB,
' SaveToDB and Delete trap errors and report them as False with text in ErrorMessage.
Imports CalvoBex
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports ADODB

Public Class SvcOrderCustomer
    Inherits SysBaseCargo

    '=========内部变量定义区============
    '要描述单、证的基本信息
    Private lObjStatus As SysConst.SysObjStatusConstants       '对象的状态，0＝没有被装载,1=存在,2=被修改,3=被删除
    ''' <summary>
    ''' The literal messages replace this text, while each error handler appends ErrorToString to
    ''' it. ClearData does not reset it, so appended text can pile up across calls.
    ''' </summary>
    Private strErrorMsg As String               '容错信息
    ''' <summary>
    ''' A value of -1 after ClearData or CopyFromDB means no saved row. LoadFromDB and the insert
    ''' branch of SaveToDB set the real key, and GetUpdateSQL and Delete use it as the row key.
    ''' </summary>
    Private lOrderCustomerID As Int32          '编号

    Private strCustomerNo As String            '客户编号
    Private strSubCustomerNo As String         '子客户编号
    Private strContactor As String             '联系人
    Private strTel As String                   '电话
    Private strFax As String                   '传真
    Private strAddress As String               '地址
    Private strCustomerCode As String          '开证编号(用于生成提单等单证的编码)
    Private strFixAgentNo As String            '固定托运人
    Private strFixConsigneeNo As String        '固定收货人
    Private lFixFlag As Int32                  '是否固定客户信息
    Private lClassType As Int32                '客户分类
    Private strInvoHead As String              '发票抬头
    Private cDebitCount As Decimal             '纸币冲抵额
    Private strFixVessleName As String         '修改的船名
    Private strFixVoyage As String             '修改的航次
    ''' <summary>
    ''' ClearData sets both fix dates to 1900-01-01, so an unset date is written by the insert and
    ''' update statements as '1900-01-01 00:00:00'.
    ''' </summary>
    Private dtFixShippingDate As Date          '修改的开船日
    Private dtFixArriveDate As Date            '修改的截关日
    Private strFixCarrierNo As String          '修改的承运 、货代编号(多个),用分页符分隔
    Private strFixOrderNote As String          '修改的 要求
    Private lFixDocType As Int32               '修改的单证副本数用“AC”两位表示，个位表示正本，十位表示副本
    Private lFixDocIndex As Int32              '修改的单证起始编号
    Private strInvoHeadNo As String            '基础数据(公司定义的发票抬头)
    Private strTradeModeNo As String           '贸易方式编号
    Private strPayWayNo As String              '支付方式编号
    Private lTranshipFlag As Int32             '是否允许转船
    Private strContactorNo As String           '联系人编号

    ''' <summary>
    ''' Through ClearData the object starts with empty fields, ID -1 and create status, so a first
    ''' SaveToDB inserts a row.
    ''' </summary>
    Public Sub New()
        Me.SetDefaultNew()
    End Sub

    '======数据设置函数区========

    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect() Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Writing the status here bypasses ChangeObjStatus. For example, setting exist on an
            ' edited object makes SaveToDB skip the update.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property OrderCustomerID() As Int32
        Get
            OrderCustomerID = lOrderCustomerID
        End Get
        Set(ByVal Value As Int32)
            ' Assigning the ID does not mark the object changed. With status exist, a later
            ' SaveToDB writes nothing; with status changed, the update targets this new ID.
            lOrderCustomerID = Value
        End Set
    End Property

    Public Property CustomerNo() As String
        Get
            CustomerNo = strCustomerNo
        End Get
        Set(ByVal Value As String)
            ' Each data setter below follows this pattern: an equal value changes nothing, while a
            ' different value is stored and ChangeObjStatus marks a loaded object as changed. VB
            ' string comparison treats Nothing as equal to an empty string, so assigning Nothing
            ' over an empty field keeps the field and the status as they were.
            If strCustomerNo <> Value Then
                strCustomerNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubCustomerNo() As String
        Get
            SubCustomerNo = strSubCustomerNo
        End Get
        Set(ByVal Value As String)
            If strSubCustomerNo <> Value Then
                strSubCustomerNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Contactor() As String
        Get
            Contactor = strContactor
        End Get
        Set(ByVal Value As String)
            If strContactor <> Value Then
                strContactor = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel() As String
        Get
            Tel = strTel
        End Get
        Set(ByVal Value As String)
            If strTel <> Value Then
                strTel = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax() As String
        Get
            Fax = strFax
        End Get
        Set(ByVal Value As String)
            If strFax <> Value Then
                strFax = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixAgentNo() As String
        Get
            FixAgentNo = strFixAgentNo
        End Get
        Set(ByVal Value As String)
            If strFixAgentNo <> Value Then
                strFixAgentNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixConsigneeNo() As String
        Get
            FixConsigneeNo = strFixConsigneeNo
        End Get
        Set(ByVal Value As String)
            If strFixConsigneeNo <> Value Then
                strFixConsigneeNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixFlag() As Int32
        Get
            FixFlag = lFixFlag
        End Get
        Set(ByVal Value As Int32)
            If lFixFlag <> Value Then
                lFixFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ClassType() As Int32
        Get
            ClassType = lClassType
        End Get
        Set(ByVal Value As Int32)
            If lClassType <> Value Then
                lClassType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoHead() As String
        Get
            InvoHead = strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DebitCount() As Decimal
        Get
            DebitCount = cDebitCount
        End Get
        Set(ByVal Value As Decimal)
            If cDebitCount <> Value Then
                cDebitCount = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixVessleName() As String
        Get
            FixVessleName = strFixVessleName
        End Get
        Set(ByVal Value As String)
            If strFixVessleName <> Value Then
                strFixVessleName = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixVoyage() As String
        Get
            FixVoyage = strFixVoyage
        End Get
        Set(ByVal Value As String)
            If strFixVoyage <> Value Then
                strFixVoyage = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixShippingDate() As Date
        Get
            FixShippingDate = dtFixShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtFixShippingDate <> Value Then
                dtFixShippingDate = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixArriveDate() As Date
        Get
            FixArriveDate = dtFixArriveDate
        End Get
        Set(ByVal Value As Date)
            If dtFixArriveDate <> Value Then
                dtFixArriveDate = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FixCarrierNo() As String
        Get
            FixCarrierNo = strFixCarrierNo
        End Get
        Set(ByVal Value As String)
            If strFixCarrierNo <> Value Then
                strFixCarrierNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixOrderNote() As String
        Get
            FixOrderNote = strFixOrderNote
        End Get
        Set(ByVal Value As String)
            If strFixOrderNote <> Value Then
                strFixOrderNote = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixDocType() As Int32
        Get
            FixDocType = lFixDocType
        End Get
        Set(ByVal Value As Int32)
            If lFixDocType <> Value Then
                lFixDocType = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FixDocIndex() As Int32
        Get
            FixDocIndex = lFixDocIndex
        End Get
        Set(ByVal Value As Int32)
            If lFixDocIndex <> Value Then
                lFixDocIndex = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoHeadNo() As String
        Get
            InvoHeadNo = strInvoHeadNo
        End Get
        Set(ByVal Value As String)
            If strInvoHeadNo <> Value Then
                strInvoHeadNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TradeModeNo() As String
        Get
            TradeModeNo = strTradeModeNo
        End Get
        Set(ByVal Value As String)
            If strTradeModeNo <> Value Then
                strTradeModeNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PayWayNo() As String
        Get
            PayWayNo = strPayWayNo
        End Get
        Set(ByVal Value As String)
            If strPayWayNo <> Value Then
                strPayWayNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TranshipFlag() As Int32
        Get
            TranshipFlag = lTranshipFlag
        End Get
        Set(ByVal Value As Int32)
            If lTranshipFlag <> Value Then
                lTranshipFlag = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ContactorNo() As String
        Get
            ContactorNo = strContactorNo
        End Get
        Set(ByVal Value As String)
            If strContactorNo <> Value Then
                strContactorNo = Value
                Me.ChangeObjStatus()
            End If
        End Set
    End Property

    '=====================内部实现函数区=======================================

    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        '从数据库中直接装载一个单、证
        On Error GoTo L1
        ' A negative key falls back to the current ID, so the default -1 reloads this object's own
        ' row. If the current ID is -1 too, the method returns False at once without touching the
        ' fields or the error text.
        If (lKey < 0) Then lKey = lOrderCustomerID
        If (lKey < 0) Then
            LoadFromDB = False
            Return False
        End If

        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the key, so the ID is copied here only after
            ' a row was found.
            If Me.LoadDataFromDB(lKey) Then
                lOrderCustomerID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success; from here on, the setters can move the object to changed.
        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Exist
        LoadFromDB = True
        Exit Function
L1:
        ' On any failure, including a missing row, ClearData empties every field and sets ID -1
        ' and create status, so a failed load leaves no half-loaded data behind.
        Me.ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        '根据编号装载一个单、证
        '如果编号为负数或不存在该编号的纪录,则返回"假"
        If (lKey < 0) Then lKey = lOrderCustomerID
        If (lKey < 0) Then
            CopyFromDB = False
        ElseIf (lKey = lOrderCustomerID And lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Exist) Then
            lOrderCustomerID = -1
            lObjStatus = SysConst.SysObjStatusConstants.SysOSCreate
            CopyFromDB = True
        Else
            ' A failed LoadFromDB has already cleared the fields, so on False the object is empty
            ' and in create status.
            If Me.LoadFromDB(lKey) Then
                lOrderCustomerID = -1
                lObjStatus = SysConst.SysObjStatusConstants.SysOSCreate
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function

    ''' <summary>
    ''' A negative lFromType skips linking. Otherwise lFromType and lBillKey, together with the new
    ''' ID, go to GetSetIDsString, whose SQL runs right after the insert.
    ''' </summary>
    Public Function SaveToDB(ByVal lFromType As Int32, ByVal lBillKey As Int32) As Boolean
        Dim sSQL As String

        On Error GoTo L1

        If G_objService.DB_IsConnect Then
            '判断当前所处的状态,分别处理
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SysOSCreate
                    '增加主订单
                    Me.CheckData()
                    ' CheckData has just run, so contact details it filled in from the master data
                    ' are part of the inserted row.
                    sSQL = Me.GetInsertSQL
                    ' The key is not in the insert column list; DB_GetInsertID returns the new ID,
                    ' and any value of 0 or less counts as a failed insert.
                    lOrderCustomerID = G_objService.DB_GetInsertID(sSQL, False)
                    If lOrderCustomerID > 0 Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Exist
                        SaveToDB = True

                        If lFromType >= 0 Then
                            ' The row is already inserted when linking runs. If the link fails the
                            ' method returns False, but the object keeps its new ID and exist
                            ' status, so a later SaveToDB sends nothing: it neither inserts a
                            ' second row nor runs the link again.
                            If Not G_objService.DB_ExecUpdateSQL(GetSetIDsString(G_objService, lFromType, SysConst.SvcIDOrderBillConstants.SvcID_OrderCustomer, lBillKey, lOrderCustomerID), False) Then
                                strErrorMsg = "关联单据错误!"
                                GoTo L1
                            End If
                        End If

                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysConst.SysObjStatusConstants.SysObjStatus_ExistChanged
                    '更新主订单
                    Me.CheckData()
                    sSQL = Me.GetUpdateSQL
                    ' The update is keyed by lOrderCustomerID. Status returns to exist only after
                    ' it succeeds, so a failed update leaves the object changed and a later
                    ' SaveToDB sends it again.
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                        lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_Exist
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing was edited since the load or the last save, so no statement is sent and
                ' the result is True.
                Case SysConst.SysObjStatusConstants.SysObjStatus_Exist
                    SaveToDB = True
                ' Covers the delete status and any other value written through ObjStatus.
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
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim sSQL As String
        '根据编号从数据库中删除一个主订单，并清空所有它所包含的内容
        '如果编号为负数，则直接返回假
        On Error GoTo L1

        ' As in LoadFromDB, a negative key falls back to the current ID. If both are negative, the
        ' method fails with a prompt for a key and no SQL runs.
        If (lKey < 0) Then lKey = lOrderCustomerID
        If (lKey < 0) Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' The statement is not tied to this object's own ID: passing another key removes that
            ' row, yet this object is still cleared below.
            sSQL = "Delete SvcOrderCustomer Where OrderCustomerID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                lObjStatus = SysConst.SysObjStatusConstants.SysOSCreate
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If

            ' After a successful delete, ClearData empties the fields and resets ID -1 and create
            ' status, so this object can be filled again and saved as a new row.
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清空所有的输出字段
        Me.ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function
    '==========================私有函数=======================================
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Dim rsTemp As Recordset
        Dim sSQl As String

        On Error GoTo L0

        LoadDataFromDB = False

        ' Reads the row by key into the fields without changing lOrderCustomerID or lObjStatus;
        ' LoadFromDB sets both. It returns False for a missing row or any error, leaving fields
        ' already read in place until LoadFromDB clears them.
        sSQl = "Select * From SvcOrderCustomer Where OrderCustomerID = " & lKey
        rsTemp = G_objService.DB_ExecSelectSQL(sSQl, False)

        ' No row: the recordset is closed and False returned before any field is touched.
        If rsTemp.EOF Then
            LoadDataFromDB = False
            rsTemp.Close()
            Exit Function
        End If

        LoadDataFromDB = True

        '获取主单信息
        strCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("CustomerNo").Value)
        strSubCustomerNo = G_objService.SB_MyTrim(rsTemp.Fields("SubCustomerNo").Value)
        strContactor = G_objService.SB_MyTrim(rsTemp.Fields("Contactor").Value)
        strTel = G_objService.SB_MyTrim(rsTemp.Fields("Tel").Value)
        strFax = G_objService.SB_MyTrim(rsTemp.Fields("Fax").Value)
        strAddress = G_objService.SB_MyTrim(rsTemp.Fields("Address").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTemp.Fields("CustomerCode").Value)
        strFixAgentNo = G_objService.SB_MyTrim(rsTemp.Fields("FixAgentNo").Value)
        strFixConsigneeNo = G_objService.SB_MyTrim(rsTemp.Fields("FixConsigneeNo").Value)
        ' Numeric columns go through SB_MyVal and then CInt or CDec. CInt rounds halves to even
        ' and raises an overflow outside the Int32 range, which jumps to L0.
        lFixFlag = CInt(G_objService.SB_MyVal(rsTemp.Fields("FixFlag").Value))
        lClassType = CInt(G_objService.SB_MyVal(rsTemp.Fields("ClassType").Value))
        strInvoHead = G_objService.SB_MyTrim(rsTemp.Fields("InvoHead").Value)
        cDebitCount = CDec(G_objService.SB_MyVal(rsTemp.Fields("DebitCount").Value))
        strFixVessleName = G_objService.SB_MyTrim(rsTemp.Fields("FixVessleName").Value)
        strFixVoyage = G_objService.SB_MyTrim(rsTemp.Fields("FixVoyage").Value)
        dtFixShippingDate = G_objService.DB_MyDate((rsTemp.Fields("FixShippingDate").Value))
        dtFixArriveDate = G_objService.DB_MyDate((rsTemp.Fields("FixArriveDate").Value))
        strFixCarrierNo = G_objService.SB_MyTrim(rsTemp.Fields("FixCarrierNo").Value)
        strFixOrderNote = G_objService.SB_MyTrim(rsTemp.Fields("FixOrderNote").Value)
        lFixDocType = CInt(G_objService.SB_MyVal(rsTemp.Fields("FixDocType").Value))
        lFixDocIndex = CInt(G_objService.SB_MyVal(rsTemp.Fields("FixDocIndex").Value))
        strInvoHeadNo = G_objService.SB_MyTrim(rsTemp.Fields("InvoHeadNo").Value)
        strTradeModeNo = G_objService.SB_MyTrim(rsTemp.Fields("TradeModeNo").Value)
        strPayWayNo = G_objService.SB_MyTrim(rsTemp.Fields("PayWayNo").Value)
        lTranshipFlag = CInt(G_objService.SB_MyVal(rsTemp.Fields("TranshipFlag").Value))
        strContactorNo = G_objService.SB_MyTrim(rsTemp.Fields("ContactorNo").Value)

        rsTemp.Close()

        Exit Function

L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        ' The recordset is closed only if it was opened, so a failure inside DB_ExecSelectSQL
        ' itself does not raise a second error here.
        If Not rsTemp Is Nothing AndAlso rsTemp.State <> ObjectStateEnum.adStateClosed Then rsTemp.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds one statement that sets all 26 data columns from the fields, keyed by
    ''' lOrderCustomerID, so the ID must belong to a loaded or inserted row. Text goes through
    ''' SB_FormatSQLString inside single quotes, numbers are concatenated bare, and dates are
    ''' written as text in yyyy-MM-dd HH:mm:ss form.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim sSQl As String

        sSQl = "Update SvcOrderCustomer Set "
        sSQl = sSQl + "CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        sSQl = sSQl + "SubCustomerNo='" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        sSQl = sSQl + "Contactor='" & G_objService.SB_FormatSQLString(strContactor) & "',"
        sSQl = sSQl + "Tel='" & G_objService.SB_FormatSQLString(strTel) & "',"
        sSQl = sSQl + "Fax='" & G_objService.SB_FormatSQLString(strFax) & "',"
        sSQl = sSQl + "Address='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        sSQl = sSQl + "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        sSQl = sSQl + "FixAgentNo='" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        sSQl = sSQl + "FixConsigneeNo='" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        sSQl = sSQl + "FixFlag=" & lFixFlag & ","
        sSQl = sSQl + "ClassType=" & lClassType & ","
        sSQl = sSQl + "InvoHead='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        sSQl = sSQl + "DebitCount=" & cDebitCount & ","
        sSQl = sSQl + "FixVessleName='" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        sSQl = sSQl + "FixVoyage='" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        sSQl = sSQl + "FixShippingDate='" & VB.Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQl = sSQl + "FixArriveDate='" & VB.Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQl = sSQl + "FixCarrierNo='" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        sSQl = sSQl + "FixOrderNote='" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        sSQl = sSQl + "FixDocType=" & lFixDocType & ","
        sSQl = sSQl + "FixDocIndex=" & lFixDocIndex & ","
        sSQl = sSQl + "InvoHeadNo='" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        sSQl = sSQl + "TradeModeNo='" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        sSQl = sSQl + "PayWayNo='" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        sSQl = sSQl + "TranshipFlag=" & lTranshipFlag & ","
        sSQl = sSQl + "ContactorNo='" & G_objService.SB_FormatSQLString(strContactorNo) & "'"

        sSQl = sSQl + " Where OrderCustomerID=" & lOrderCustomerID

        GetUpdateSQL = sSQl
    End Function

    ''' <summary>
    ''' Builds the insert for the same 26 columns as GetUpdateSQL, matching the column list and the
    ''' value list by position. Here PayWayNo comes before TradeModeNo in both lists, unlike the
    ''' update, so any column added or moved must be changed in both lists at the same place.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim sSQl As String

        sSQl = "Insert Into SvcOrderCustomer ("
        sSQl = sSQl + "CustomerNo,"
        sSQl = sSQl + "SubCustomerNo,"
        sSQl = sSQl + "Contactor,"
        sSQl = sSQl + "Tel,"
        sSQl = sSQl + "Fax,"
        sSQl = sSQl + "Address,"
        sSQl = sSQl + "CustomerCode,"
        sSQl = sSQl + "FixAgentNo,"
        sSQl = sSQl + "FixConsigneeNo,"
        sSQl = sSQl + "FixFlag,"
        sSQl = sSQl + "ClassType,"
        sSQl = sSQl + "InvoHead,"
        sSQl = sSQl + "DebitCount,"
        sSQl = sSQl + "FixVessleName,"
        sSQl = sSQl + "FixVoyage,"
        sSQl = sSQl + "FixShippingDate,"
        sSQl = sSQl + "FixArriveDate,"
        sSQl = sSQl + "FixCarrierNo,"
        sSQl = sSQl + "FixOrderNote,"
        sSQl = sSQl + "FixDocType,"
        sSQl = sSQl + "FixDocIndex,"
        sSQl = sSQl + "InvoHeadNo,"
        sSQl = sSQl + "PayWayNo,"
        sSQl = sSQl + "TradeModeNo,"
        sSQl = sSQl + "TranshipFlag,"
        sSQl = sSQl + "ContactorNo"
        sSQl = sSQl + ") Values("

        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strCustomerNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strSubCustomerNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strContactor) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strTel) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFax) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixAgentNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixConsigneeNo) & "',"
        sSQl = sSQl & lFixFlag & ","
        sSQl = sSQl & lClassType & ","
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        sSQl = sSQl & cDebitCount & ","
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixVessleName) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixVoyage) & "',"
        sSQl = sSQl + "'" & VB.Format(dtFixShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQl = sSQl + "'" & VB.Format(dtFixArriveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixCarrierNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strFixOrderNote) & "',"
        sSQl = sSQl & lFixDocType & ","
        sSQl = sSQl & lFixDocIndex & ","
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strInvoHeadNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strPayWayNo) & "',"
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strTradeModeNo) & "',"
        sSQl = sSQl & lTranshipFlag & ","
        sSQl = sSQl + "'" & G_objService.SB_FormatSQLString(strContactorNo) & "'"

        sSQl = sSQl & ")"
        GetInsertSQL = sSQl
    End Function

    ''' <summary>
    ''' With bCopy False, every data field goes to its empty value. With True, the data stays and
    ''' only the status, ID and CustomerCode are reset, which turns the object into an unsaved copy
    ''' that is inserted with a blank CustomerCode unless one is set again.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If (bCopy = False) Then
            strCustomerNo = ""
            strSubCustomerNo = ""
            strContactor = ""
            strTel = ""
            strFax = ""
            strAddress = ""
            strFixAgentNo = ""
            strFixConsigneeNo = ""
            lFixFlag = 0
            lClassType = 0
            strInvoHead = ""
            cDebitCount = 0
            strFixVessleName = ""
            strFixVoyage = ""
            dtFixShippingDate = CDate("1900-01-01")
            dtFixArriveDate = CDate("1900-01-01")
            strFixCarrierNo = ""
            strFixOrderNote = ""
            lFixDocType = 0
            lFixDocIndex = 0
            strInvoHeadNo = ""
            strTradeModeNo = ""
            strPayWayNo = ""
            lTranshipFlag = 0
            strContactorNo = ""
        End If
        ' These three lines run in both modes; ID -1 with create status is what makes the next
        ' SaveToDB insert.
        lObjStatus = SysConst.SysObjStatusConstants.SysOSCreate
        lOrderCustomerID = -1
        strCustomerCode = ""
    End Sub

    Private Sub SetDefaultNew()
        '设置一个单证的初始状态
        Me.ClearData()
    End Sub

    ''' <summary>
    ''' Only exist moves, to changed. Create stays create, so edits before the first save still lead
    ''' to an insert, and changed and the delete status stay as they are. Example: after a load,
    ''' setting Tel once gives changed, and setting Fax afterwards leaves it changed.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '根据当前状态变化该对象的状态
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.SysOSCreate
            Case SysConst.SysObjStatusConstants.SysObjStatus_ExistChanged
            Case SysConst.SysObjStatusConstants.SysObjStatus_Exist
                lObjStatus = SysConst.SysObjStatusConstants.SysObjStatus_ExistChanged
            Case SysConst.SysObjStatusConstants.SysobjStatus_ExistDele
        End Select
    End Sub

    ''' <summary>
    ''' Writes defaults straight into the fields, bypassing the setters, so it never alters the
    ''' status. SaveToDB calls it just before building the insert or update.
    ''' </summary>
    Private Sub CheckData()
        '对数据完整性和正确性进行检查
        '对缺省的数据进行处理

        If strCustomerNo.Length > 0 And strContactor.Length = 0 And strContactorNo.Length = 0 Then
            ' Runs only when a customer number is set and both the contact name and the contact
            ' number are empty. Contactor, Tel, Fax and ClassType are then copied from the
            ' MTObject row whose ObjectNo is the customer number, overwriting any Tel or Fax the
            ' caller set. With no such row, nothing changes.
            Dim rsTemp As Recordset
            rsTemp = G_objService.DB_ExecSelectSQL("Select LinkMan1,Tel1,Fax1,ClassType From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'", False)
            If rsTemp.EOF = False Then
                strContactor = G_objService.SB_MyTrim(rsTemp.Fields("LinkMan1").Value)
                strTel = G_objService.SB_MyTrim(rsTemp.Fields("Tel1").Value)
                strFax = G_objService.SB_MyTrim(rsTemp.Fields("Fax1").Value)
                lClassType = CInt(G_objService.SB_MyVal(rsTemp.Fields("ClassType").Value))
            End If
            rsTemp.Close()
        End If

        ' Whenever a contact number is set, the contact name is replaced by the lookup from
        ' MT_GetFieldContent, so a name entered together with a number is not kept.
        If strContactorNo.Length > 0 Then
            strContactor = G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MaintainType_PersonnelInfo, strContactorNo)
        End If

    End Sub

End Class
