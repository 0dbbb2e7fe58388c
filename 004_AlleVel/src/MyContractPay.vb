' Keeps one row of the MyContractPay table in memory as typed fields and tracks, in lObjStatus,
' whether the row is new, unchanged since load or save, edited, or deleted. Every property setter
' except the ID and status setters routes changes through ChangeObjStatus, which moves a loaded
' object from OBJ_PERSIST to OBJ_EDITED. SaveToDB then picks INSERT or UPDATE from that state, and
' LoadFromDB, CopyFromDB and Delete reset it. All database work goes through G_objService, so
' SetService must succeed before any load, save or delete. Failures append text to strErrorMsg
' instead of raising.
Option Strict Off
Option Explicit On
Imports ADODB
Public Class MyContractPay

    '对象状态(0-新建 1-数据完整未修改 2-数据被修改过 3-已删除)
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Failure paths in LoadFromDB, SaveToDB, Delete and LoadDataFromDB append to this text rather
    ''' than replace it, and nothing here resets it, not even ClearData. After a failed call, older
    ''' messages can therefore still come first.
    ''' </summary>
    Private strErrorMsg As String               '错误信息
    '对象属性变量
    '		MyContractPay ID
    Private lMyContractPayID As Integer
    '		MyContract ID
    Private lMyContractID As Integer
    '		Contract Person No
    Private strMakingPersonNo As String
    '		Contract Date
    Private dtMakingDate As Date
    '		付款方式1
    Private lPayType As Integer
    '		Contract Note
    Private strPayNote As String
    '		付款期限
    Private strPayDays As String
    '		逾期标记
    Private lOverFlag As Integer
    '		逾期开始日期
    Private dtOverDate As Date
    '		发票号
    Private strInvoiceCode As String
    '		付款状态
    Private lPayStatus As Integer
    '		撤消标记
    Private lCancelFlag As Integer
    '		合同编号
    Private strContractCode As String
    '		付款对象编号
    Private strPayObjNo As String
    '		付款、发票、收据金额
    Private cPayFeeAmount As Decimal
    '		计提类型
    Private lCreditDebitType As Integer
    '		费用类型编号
    Private strFeeTypeNo As String

    '对象初始化
    Public Sub New()
        ' ClearData runs through SetDefaultNew, so a fresh object is OBJ_NEW with ID -1, and
        ' calling SaveToDB on it inserts a row.
        SetDefaultNew()
    End Sub
    '设置服务器对象
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        ' A service is stored only if it reports a live connection. On False, the G_objService
        ' already in place stays unchanged.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function
    '对象状态
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' The status is written with no check and without ChangeObjStatus. Forcing OBJ_EDITED
            ' makes the next SaveToDB issue an UPDATE, and forcing OBJ_PERSIST makes it write
            ' nothing.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    '		MyContractPay ID
    Public Property MyContractPayID() As Integer
        Get
            MyContractPayID = lMyContractPayID
        End Get
        Set(ByVal Value As Integer)
            ' Setting the ID alone does not change the state, yet LoadFromDB, CopyFromDB and
            ' Delete default to this ID, and the UPDATE's WHERE clause uses it.
            lMyContractPayID = Value
        End Set        '		MyContract ID
    End Property
    Public Property MyContractID() As Integer
        Get
            MyContractID = lMyContractID
        End Get
        Set(ByVal Value As Integer)
            ' The comparison comes first, so assigning the current value again leaves an
            ' OBJ_PERSIST object unchanged. Every setter below follows the same pattern.
            If lMyContractID <> Value Then
                lMyContractID = Value
                ChangeObjStatus()
            End If
        End Set        '		Contract Person No
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to an
            ' empty field does not count as a change.
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set        '		Contract Date
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set        '		付款方式1
    End Property
    Public Property PayType() As Integer
        Get
            PayType = lPayType
        End Get
        Set(ByVal Value As Integer)
            If lPayType <> Value Then
                lPayType = Value
                ChangeObjStatus()
            End If
        End Set        '		Contract Note
    End Property
    Public Property PayNote() As String
        Get
            PayNote = strPayNote
        End Get
        Set(ByVal Value As String)
            If strPayNote <> Value Then
                strPayNote = Value
                ChangeObjStatus()
            End If
        End Set        '		付款期限
    End Property
    Public Property PayDays() As String
        Get
            PayDays = strPayDays
        End Get
        Set(ByVal Value As String)
            If strPayDays <> Value Then
                strPayDays = Value
                ChangeObjStatus()
            End If
        End Set        '		逾期标记
    End Property
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set        '		逾期开始日期
    End Property
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set        '		发票号
    End Property
    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set        '		付款状态
    End Property
    Public Property PayStatus() As Integer
        Get
            PayStatus = lPayStatus
        End Get
        Set(ByVal Value As Integer)
            If lPayStatus <> Value Then
                lPayStatus = Value
                ChangeObjStatus()
            End If
        End Set        '		撤消标记
    End Property
    Public Property CancelFlag() As Integer
        Get
            CancelFlag = lCancelFlag
        End Get
        Set(ByVal Value As Integer)
            If lCancelFlag <> Value Then
                lCancelFlag = Value
                ChangeObjStatus()
            End If
        End Set        '		合同编号
    End Property
    Public Property ContractCode() As String
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set        '		付款对象编号
    End Property
    Public Property PayObjNo() As String
        Get
            PayObjNo = strPayObjNo
        End Get
        Set(ByVal Value As String)
            If strPayObjNo <> Value Then
                strPayObjNo = Value
                ChangeObjStatus()
            End If
        End Set        '		付款、发票、收据金额
    End Property
    Public Property PayFeeAmount() As Decimal
        Get
            PayFeeAmount = cPayFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPayFeeAmount <> Value Then
                cPayFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set        '		计提类型
    End Property
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set        '		费用类型编号
    End Property
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' With no key, or a negative one, the held ID is used. If that is also negative, as on a new
    ''' object with ID -1, the call fails at once through L1. On success, the fields, the ID and
    ''' OBJ_PERSIST are set together.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1
        Dim bTmp As Boolean
        Dim objRec As Recordset

        If lKey < 0 Then lKey = lMyContractPayID
        If (lKey < 0) Then
            bTmp = False
            GoTo L1
        End If

        bTmp = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills only the data fields, and the ID is stored here only after it
            ' succeeds. A missing row returns False and leads to L1.
            If LoadDataFromDB(lKey) Then
                ' Under Option Strict Off, the Long key is narrowed to Integer implicitly. A key
                ' beyond Integer range raises an error, which On Error sends to L1.
                lMyContractPayID = lKey
                bTmp = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Marking the object as persisted is what lets later setter calls turn it into OBJ_EDITED.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST
        LoadFromDB = bTmp
        Exit Function
L1:
        ' Every failure, including a key with no row, wipes the object back to a new, empty one
        ' with ID -1. Unsaved edits and the previous ID are lost.
        ClearData()                                         '清空数据
        strErrorMsg = strErrorMsg & ErrorToString()        '保留错误信息
        LoadFromDB = False
    End Function
    ''' <summary>
    ''' Turns a stored row into an unsaved duplicate: the data is kept while the ID becomes -1 and
    ''' the state OBJ_NEW, so the next SaveToDB inserts a new row. With key 7 on an object holding
    ''' unedited row 7, no read happens. With row 7 held but edited, row 7 is reloaded first,
    ''' discarding the edits.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Long = -1) As Boolean
        If lKey < 0 Then lKey = lMyContractPayID
        If (lKey < 0) Then
            CopyFromDB = False
            Exit Function
        '装入相同的记录
        ElseIf lKey = lMyContractPayID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST Then
            lMyContractPayID = -1                           '清除主键值
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW                    '设置成新建状态
            CopyFromDB = True
            Exit Function
        Else
            ' If the load fails, LoadFromDB has already cleared the object and recorded the error.
            If LoadFromDB(lKey) Then
                lMyContractPayID = -1                           '清除主键值
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW           '设置成新建状态
                CopyFromDB = True
                Exit Function
            Else
                CopyFromDB = False
                Exit Function
            End If
        End If
    End Function

    ''' <summary>
    ''' The SQL is chosen by state: OBJ_NEW inserts, OBJ_EDITED updates, and OBJ_PERSIST writes
    ''' nothing but still returns True.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bTmp As Boolean
        Dim sSQL As String

        If G_objService.DB_IsConnect Then
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                    sSQL = GetInsertSQL()
                    ' The returned key overwrites the ID even when it is 0 or negative. In that
                    ' case the state stays OBJ_NEW, so a retry inserts again.
                    lMyContractPayID = G_objService.DB_GetInsertID(sSQL, False)
                    If lMyContractPayID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST
                        bTmp = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDITED
                    sSQL = GetUpdateSQL()
                    ' The UPDATE targets the held ID. Only after the service reports success does
                    ' the state return to OBJ_PERSIST.
                    If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST
                        bTmp = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                    '已经被存储,无需再保存
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST
                    bTmp = True
                    '件已被删除,无需保存
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETED
                ' For a deleted object, bTmp stays False and no message is added, so the call
                ' returns False with strErrorMsg unchanged.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        SaveToDB = bTmp
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()        '保留错误信息
        SaveToDB = False
    End Function

    Public Function Delete(Optional ByVal lKey As Long = -1) As Boolean
        On Error GoTo L1
        Dim bTmp As Boolean
        Dim sSQL As String

        ' When no key is given, the current ID is used. A key that is passed in may name a
        ' different row; this object's data is then kept.
        If lKey < 0 Then lKey = lMyContractPayID
        If (lKey < 0) Then
            bTmp = False
            strErrorMsg = "请输入编号!"
            GoTo L1
        End If

        bTmp = False
        If G_objService.DB_IsConnect Then
            ' The key is a Long, so concatenation yields only digits. For example, key 42 gives
            ' "Delete From MyContractPay Where MyContractPayID= 42".
            sSQL = "Delete From MyContractPay Where MyContractPayID= " & lKey
            If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                If lKey = lMyContractPayID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW           '设置成清空状态
                '设置成已被删除状态
                If lKey = lMyContractPayID Then lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETED
                bTmp = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bTmp = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' ClearData runs after the state was set to OBJ_DELETED, so a successful delete of the held
        ' row leaves the object OBJ_NEW with ID -1 and default fields. Calling SaveToDB afterwards
        ' would insert a new row.
        If lKey = lMyContractPayID Then ClearData()                                         '清空数据
        Delete = bTmp
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()        '保留错误信息
        Delete = False
    End Function

    ''' <summary>
    ''' This is the only place fields are read from the database. It does not touch the ID or the
    ''' state, which LoadFromDB sets afterwards. On a missing row it returns False without adding a
    ''' message.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Long) As Boolean
        On Error GoTo L0
        Dim bTmp As Boolean
        Dim sTmp As String
        Dim objRec As Recordset

        sTmp = "Select * From MyContractPay Where MyContractPayID = " & lKey
        objRec = G_objService.DB_ExecSelectSQL(sTmp, False)
        ' EOF right after the query means no row has this key. The recordset is closed before
        ' returning.
        If objRec.EOF Then
            objRec.Close()
            LoadDataFromDB = False
            Exit Function
        End If
        ' Each column is read by name and passed through the service's SB_MyVal, SB_MyTrim or
        ' DB_MyDate before it lands in a typed field. A column name missing from the result raises
        ' an error that goes to L0.
        bTmp = True
'		MyContract ID
        lMyContractID = G_objService.SB_MyVal(objRec.Fields("MyContractID").Value)
'		Contract Person No
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)
'		Contract Date
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
'		付款方式1
        lPayType = G_objService.SB_MyVal(objRec.Fields("PayType").Value)
'		Contract Note
        strPayNote = G_objService.SB_MyTrim(objRec.Fields("PayNote").Value)
'		付款期限
        strPayDays = G_objService.SB_MyTrim(objRec.Fields("PayDays").Value)
'		逾期标记
        lOverFlag = G_objService.SB_MyVal(objRec.Fields("OverFlag").Value)
'		逾期开始日期
        dtOverDate = G_objService.DB_MyDate(objRec.Fields("OverDate").Value)
'		发票号
        strInvoiceCode = G_objService.SB_MyTrim(objRec.Fields("InvoiceCode").Value)
'		付款状态
        lPayStatus = G_objService.SB_MyVal(objRec.Fields("PayStatus").Value)
'		撤消标记
        lCancelFlag = G_objService.SB_MyVal(objRec.Fields("CancelFlag").Value)
'		合同编号
        strContractCode = G_objService.SB_MyTrim(objRec.Fields("ContractCode").Value)
'		付款对象编号
        strPayObjNo = G_objService.SB_MyTrim(objRec.Fields("PayObjNo").Value)
'		付款、发票、收据金额
        cPayFeeAmount = G_objService.SB_MyVal(objRec.Fields("PayFeeAmount").Value)
'		计提类型
        lCreditDebitType = G_objService.SB_MyVal(objRec.Fields("CreditDebitType").Value)
'		费用类型编号
        strFeeTypeNo = G_objService.SB_MyTrim(objRec.Fields("FeeTypeNo").Value)
        objRec.Close()
        LoadDataFromDB = bTmp
        Exit Function
L0:
        ' The recordset may still be Nothing if the query itself failed, and it may already be
        ' closed. It is therefore closed only when it exists and is open.
        If Not objRec Is Nothing AndAlso objRec.State <> ObjectStateEnum.adStateClosed Then objRec.Close()
        strErrorMsg = strErrorMsg & ErrorToString()        '保留错误信息
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' All fifteen data columns are written on every update, not just the changed ones. Strings go
    ''' through SB_FormatSQLString inside quotes, dates are formatted and quoted, and numbers are
    ''' appended as they are. For example, MyContractID 5 and PayType 2 produce
    ''' "MyContractID=5,…,PayType=2,".
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim sSQL As String

        sSQL = "Update MyContractPay Set "
        '		MyContract ID
        sSQL = sSQL & "MyContractID=" & lMyContractID & ","
        '		Contract Person No
        sSQL = sSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        '		Contract Date
        sSQL = sSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '		付款方式1
        sSQL = sSQL & "PayType=" & lPayType & ","
        '		Contract Note
        sSQL = sSQL & "PayNote='" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        '		付款期限
        sSQL = sSQL & "PayDays='" & G_objService.SB_FormatSQLString(strPayDays) & "',"
        '		逾期标记
        sSQL = sSQL & "OverFlag=" & lOverFlag & ","
        '		逾期开始日期
        sSQL = sSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        '		发票号
        sSQL = sSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        '		付款状态
        sSQL = sSQL & "PayStatus=" & lPayStatus & ","
        '		撤消标记
        sSQL = sSQL & "CancelFlag=" & lCancelFlag & ","
        '		合同编号
        sSQL = sSQL & "ContractCode='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        '		付款对象编号
        sSQL = sSQL & "PayObjNo='" & G_objService.SB_FormatSQLString(strPayObjNo) & "',"
        '		付款、发票、收据金额
        sSQL = sSQL & "PayFeeAmount=" & cPayFeeAmount & ","
        '		计提类型
        sSQL = sSQL & "CreditDebitType=" & lCreditDebitType & ","
        '		费用类型编号
        sSQL = sSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        ' The ID column is not in the SET list; it serves only to pick the row.
        sSQL = sSQL & " Where MyContractPayID=" & lMyContractPayID

        GetUpdateSQL = sSQL
    End Function

    ''' <summary>
    ''' MyContractPayID is left out of the column list. SaveToDB gets the new key back from
    ''' DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim sSQL As String
        sSQL = "Insert Into MyContractPay ("
        sSQL = sSQL & "MyContractID,"
        sSQL = sSQL & "MakingPersonNo,"
        sSQL = sSQL & "MakingDate,"
        sSQL = sSQL & "PayType,"
        sSQL = sSQL & "PayNote,"
        sSQL = sSQL & "PayDays,"
        sSQL = sSQL & "OverFlag,"
        sSQL = sSQL & "OverDate,"
        sSQL = sSQL & "InvoiceCode,"
        sSQL = sSQL & "PayStatus,"
        sSQL = sSQL & "CancelFlag,"
        sSQL = sSQL & "ContractCode,"
        sSQL = sSQL & "PayObjNo,"
        sSQL = sSQL & "PayFeeAmount,"
        sSQL = sSQL & "CreditDebitType,"
        sSQL = sSQL & "FeeTypeNo"
        ' The values below must follow the same order as the fifteen column names above;
        ' reordering one list without the other puts data in the wrong columns.
        sSQL = sSQL & ") Values("
        sSQL = sSQL & lMyContractID & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' A date that was never set still holds the 1900-01-01 default from ClearData and is
        ' written as '1900-01-01 00:00:00'.
        sSQL = sSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & lPayType & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strPayNote) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strPayDays) & "',"
        sSQL = sSQL & lOverFlag & ","
        sSQL = sSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        sSQL = sSQL & lPayStatus & ","
        sSQL = sSQL & lCancelFlag & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strPayObjNo) & "',"
        sSQL = sSQL & cPayFeeAmount & ","
        sSQL = sSQL & lCreditDebitType & ","
        sSQL = sSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'"
        sSQL = sSQL & ")"
        GetInsertSQL = sSQL
    End Function

    '清空数据
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets the state to OBJ_NEW, the ID to -1 and every field to its empty default, but
        ' keeps strErrorMsg. Because it is public, calling it on a loaded object turns it into a
        ' new one, and its next SaveToDB inserts a row.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
'		MyContractPay ID
        lMyContractPayID = -1
'		MyContract ID
        lMyContractID = -1
'		Contract Person No
        strMakingPersonNo = ""
'		Contract Date
        dtMakingDate = "1900-01-01"
'		付款方式1
        lPayType = 0
'		Contract Note
        strPayNote = ""
'		付款期限
        strPayDays = ""
'		逾期标记
        lOverFlag = 0
'		逾期开始日期
        dtOverDate = "1900-01-01"
'		发票号
        strInvoiceCode = ""
'		付款状态
        lPayStatus = 0
'		撤消标记
        lCancelFlag = 0
'		合同编号
        strContractCode = ""
'		付款对象编号
        strPayObjNo = ""
'		付款、发票、收据金额
        cPayFeeAmount = 0
'		计提类型
        lCreditDebitType = 0
'		费用类型编号
        strFeeTypeNo = ""
    End Sub

    Private Sub SetDefaultNew()
    ClearData()
    End Sub
    '改变状态
    Private Sub ChangeObjStatus()
        ' Only OBJ_PERSIST changes, becoming OBJ_EDITED. OBJ_NEW stays new, so an unsaved object
        ' still inserts together with its edits, and OBJ_EDITED and OBJ_DELETED stay as they are.
        Select Case lObjStatus
            '新建对象,无需修改对象状态
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_NEW
                '对象已被修改
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDITED
                '已经存储的数据,属性被修改过,将状态设置成OBJ_EDITED
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_PERSIST
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_EDITED
                '已被删除对象不能够在修改
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_DELETED
                '未知状态
            Case Else
        End Select
    End Sub

End Class
