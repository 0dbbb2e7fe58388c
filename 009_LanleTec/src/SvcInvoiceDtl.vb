' Holds one row of the SvcInvoiceDtl table in memory and moves it to and from the database through
' G_objService, which SetService must supply before any load, save or delete. Each property setter
' that really changes a value calls ChangeObjStatus, so a loaded object turns from LoadFromDB into
' Update while a new one stays New. SaveToDB reads that status to choose between the INSERT from
' GetInsertSQL and the UPDATE from GetUpdateSQL, then marks the object LoadFromDB again.
' LoadFromDB, CopyFromDB and Delete all read the row through the private LoadDataFromDB, and
' ClearData resets every field to its empty defaults.
Imports CalvoBex.SysConst
Imports CalvoBex

''' <summary>
''' 辅助账类
''' </summary>
Public Class SvcInvoiceDtl
    Inherits CalvoBex.SysBaseCargo
    '状态属性
    '错误信息属性

    Private lObjStatus As SysObjStatusConstants     'SysObjStatusConstants 对象状态
    ''' <summary>
    ''' Failure paths append ErrorToString() to whatever this already holds, and ClearData leaves it
    ''' untouched, so the text can carry over from an earlier failed call unless a later path
    ''' assigns a fresh message first.
    ''' </summary>
    Private strErrorMsg As String                   '错误信息

    '属性项
    Private lInvoiceDtlID As Integer                'InvoiceDtlID 编号

    ''' <summary>
    ''' ClearData sets this to -1, so a new object inserted without setting InvoiceID writes -1 into
    ''' the table.
    ''' </summary>
    Private lInvoiceID As Integer                   'InvoiceID 开票主表编号
    Private strInvoiceDtlFlowNo As String           'InvoiceDtlFlowNo
    Private strFPHM As String                       'FPHM 发票号码
    Private strFPDM As String                       'FPDM 发票代码
    Private lDtlCurrencyType As Integer             'DtlCurrencyType 不含税费用币种
    Private strDtlFeeTypeName As String             'DtlFeeTypeName 不含税费用名称
    Private cDtlFeeAmount As Decimal                'DtlFeeAmount 不含税费用金额
    Private strYFPHM As String                      'YFPHM 原发票号码
    Private strYFPDM As String                      'YFPDM 原发票代码
    Private strPDFURL As String                     'PDFURL 发票文件URL
    Private lInvoiceDtlType As Integer              'InvoiceDtlType 辅助账类型
    Private cvouchermoney As Decimal                'vouchermoney 红冲金额，自己给自己开
    Private strFeeOverCode As String                'FeeOverCode 费用结算性质码
    Private strInvoiceDtlNote As String             'InvoiceDtlNote 分录行摘要
    Private cTotalTaxAmount As Decimal              'TotalTaxAmount 费用税额
    ''' <summary>
    ''' Defaults to 1900-01-01 through ClearData and is written to the table as that value when
    ''' never set.
    ''' </summary>
    Private dtInvoicedate As Date                   'Invoicedate 开票日期

    ''' <summary>
    ''' Running ClearData here gives a fresh object InvoiceDtlID -1 and status New, so its first
    ''' SaveToDB takes the insert branch.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    '服务对象存取函数集
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' When the service reports no connection, the call returns False and any G_objService
        ' assigned earlier is kept.
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '方法属性区
    '状态属性
    '错误信息属性
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Setting ObjStatus directly does not go through ChangeObjStatus, so a caller can
            ' force New or Update and thereby choose which statement SaveToDB runs.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    '属性项
    Public Property InvoiceDtlID() As Integer
        Get
            Return lInvoiceDtlID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other setters this does not call ChangeObjStatus, yet the value becomes
            ' the WHERE key of GetUpdateSQL and the default key of LoadFromDB, CopyFromDB and
            ' Delete.
            lInvoiceDtlID = Value
        End Set
    End Property

    Public Property InvoiceID() As Integer
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            ' Status changes only when the value really differs, so assigning the value the field
            ' already holds keeps a loaded object at LoadFromDB and SaveToDB writes nothing.
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceDtlFlowNo() As String
        Get
            Return strInvoiceDtlFlowNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing to a field
            ' holding "" neither stores Nothing nor marks the object changed.
            If strInvoiceDtlFlowNo <> Value Then
                strInvoiceDtlFlowNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FPHM() As String
        Get
            Return strFPHM
        End Get
        Set(ByVal Value As String)
            If strFPHM <> Value Then
                strFPHM = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FPDM() As String
        Get
            Return strFPDM
        End Get
        Set(ByVal Value As String)
            If strFPDM <> Value Then
                strFPDM = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlCurrencyType() As Integer
        Get
            Return lDtlCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lDtlCurrencyType <> Value Then
                lDtlCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlFeeTypeName() As String
        Get
            Return strDtlFeeTypeName
        End Get
        Set(ByVal Value As String)
            If strDtlFeeTypeName <> Value Then
                strDtlFeeTypeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DtlFeeAmount() As Decimal
        Get
            Return cDtlFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal equality compares by value, so assigning 1.00 when the field holds 1.0
            ' counts as no change and the stored scale stays as it was.
            If cDtlFeeAmount <> Value Then
                cDtlFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property YFPHM() As String
        Get
            Return strYFPHM
        End Get
        Set(ByVal Value As String)
            If strYFPHM <> Value Then
                strYFPHM = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property YFPDM() As String
        Get
            Return strYFPDM
        End Get
        Set(ByVal Value As String)
            If strYFPDM <> Value Then
                strYFPDM = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PDFURL() As String
        Get
            Return strPDFURL
        End Get
        Set(ByVal Value As String)
            If strPDFURL <> Value Then
                strPDFURL = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceDtlType() As Integer
        Get
            Return lInvoiceDtlType
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceDtlType <> Value Then
                lInvoiceDtlType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property vouchermoney() As Decimal
        Get
            Return cvouchermoney
        End Get
        Set(ByVal Value As Decimal)
            If cvouchermoney <> Value Then
                cvouchermoney = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeOverCode() As String
        Get
            Return strFeeOverCode
        End Get
        Set(ByVal Value As String)
            If strFeeOverCode <> Value Then
                strFeeOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceDtlNote() As String
        Get
            Return strInvoiceDtlNote
        End Get
        Set(ByVal Value As String)
            If strInvoiceDtlNote <> Value Then
                strInvoiceDtlNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TotalTaxAmount() As Decimal
        Get
            Return cTotalTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalTaxAmount <> Value Then
                cTotalTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Invoicedate() As Date
        Get
            Return dtInvoicedate
        End Get
        Set(ByVal Value As Date)
            ' Dates compare to the tick, so a value that differs only in its time part still marks
            ' the object changed.
            If dtInvoicedate <> Value Then
                dtInvoicedate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '方法函数区
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error in this method, including one raised inside G_objService, jumps to L1,
        ' which clears the object and returns False.
        On Error GoTo L1
        Dim bRet As Boolean

        ' A key of -1 means use the current InvoiceDtlID; the second test fails when that is also
        ' negative. Example: LoadFromDB() on a fresh object resolves to -1 and returns False
        ' without a query. A key of 0 passes both tests.
        If lKey < 0 Then
            lKey = lInvoiceDtlID
        End If
        If lKey < 0 Then
            Return False
        End If

        bRet = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB returns False when no row has this key; the jump to L1 then empties
            ' the object.
            If LoadDataFromDB(lKey) Then
                lInvoiceDtlID = lKey
                bRet = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB fills the fields without the setters, so the status must be set here;
        ' otherwise an object that was in Update state would stay Update after a fresh load.
        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB

        Return bRet

L1:
        ' Every failure, including a missing row, wipes the object to ID -1 and status New, so a
        ' failed reload also discards any unsaved edits.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bIsData As Boolean

        ' Same key resolution as LoadFromDB: a negative argument falls back to the current
        ' InvoiceDtlID, and a still-negative key returns False.
        bIsData = (lKey < 0)
        If bIsData = True Then
            lKey = lInvoiceDtlID
        End If

        bIsData = (lKey < 0)
        If bIsData = True Then
            Return False
        End If

        ' Fast path with no database read: only when this exact row is loaded and unchanged. An
        ' edited object (status Update) is reloaded, so its edits are lost. As on the reload path,
        ' InvoiceDtlID drops to -1.
        bIsData = ((lKey = lInvoiceDtlID) And (lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB))
        ' Example: an unchanged object loaded as row 5 called with CopyFromDB(5) returns True with
        ' no query; the same object called with CopyFromDB(7) loads row 7 first. Either way the
        ' next SaveToDB inserts a new row holding the copied values.
        If bIsData = True Then
            lInvoiceDtlID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            ' When this load fails, LoadFromDB has already cleared the object, so a failed copy
            ' leaves it empty rather than unchanged.
            bIsData = LoadFromDB(lKey)
            If bIsData = True Then
                lInvoiceDtlID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' The status decides the statement: New inserts, Update updates, LoadFromDB means
            ' nothing to write, and anything else is refused.
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    strSQL = GetInsertSQL()
                    ' The returned key replaces InvoiceDtlID. Only a value above 0 counts as
                    ' success; otherwise the field keeps that value and the status stays New.
                    lInvoiceDtlID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInvoiceDtlID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB
                        bRet = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusUpdate
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoadFromDB
                        bRet = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' An unchanged loaded object reports success without touching the database.
                Case SysObjStatusConstants.SysObjStatusLoadFromDB
                    bRet = True
                ' Delete status is refused here; Delete itself leaves the object New rather than
                ' Delete.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Return bRet

L1:
        ' Unlike LoadFromDB this error path does not clear the object, so after a failed save the
        ' fields and status remain for another attempt.
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bRet As Boolean
        Dim strSQL As String

        ' A negative argument falls back to the current InvoiceDtlID; if that is negative too the
        ' call fails with a message and no query.
        If lKey < 0 Then
            lKey = lInvoiceDtlID
        End If
        If lKey < 0 Then
            Dim bIsTrue As Boolean
            bIsTrue = False
            strErrorMsg = "请输入编号!"
            Return bIsTrue
        End If

        ' Reading the row first makes a missing key fail before any DELETE is sent, and it fills
        ' the fields from that row until ClearData below empties them.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        lInvoiceDtlID = lKey

        If G_objService.DB_IsConnect Then
            strSQL = "Delete From SvcInvoiceDtl Where InvoiceDtlID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                bRet = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            bRet = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete the object is reset to ID -1 and status New, so a following
        ' SaveToDB would insert it as a new empty row.
        ClearData()
        Return bRet

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Fills the fields straight from the row without the setters, so the status is left for the
    ''' caller to set; it also leaves InvoiceDtlID to the caller.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim bRet As Boolean
        Dim objRs As ADODB.Recordset

        ' The integer key is concatenated into the query, and only the first returned row is read.
        objRs = G_objService.DB_ExecSelectSQL("Select * From SvcInvoiceDtl Where InvoiceDtlID= " & lKey, False)
        ' No row gives False with the recordset closed and no error text added.
        If objRs.EOF Then
            bRet = False
            objRs.Close()
            Return bRet
        Else
            bRet = True
        End If

        ' Each column passes through a G_objService helper before conversion; the column names
        ' must match the table exactly, because a missing column raises an error that jumps to L0.
        lInvoiceID = CInt(G_objService.SB_MyVal(objRs.Fields("InvoiceID").Value))  '开票主表编号
        strInvoiceDtlFlowNo = G_objService.SB_MyTrim(objRs.Fields("InvoiceDtlFlowNo").Value)
        strFPHM = G_objService.SB_MyTrim(objRs.Fields("FPHM").Value)  '发票号码
        strFPDM = G_objService.SB_MyTrim(objRs.Fields("FPDM").Value)  '发票代码
        lDtlCurrencyType = CInt(G_objService.SB_MyVal(objRs.Fields("DtlCurrencyType").Value))  '不含税费用币种
        strDtlFeeTypeName = G_objService.SB_MyTrim(objRs.Fields("DtlFeeTypeName").Value)  '不含税费用名称
        cDtlFeeAmount = CDec(G_objService.SB_MyVal(objRs.Fields("DtlFeeAmount").Value))  '不含税费用金额
        strYFPHM = G_objService.SB_MyTrim(objRs.Fields("YFPHM").Value)  '原发票号码
        strYFPDM = G_objService.SB_MyTrim(objRs.Fields("YFPDM").Value)  '原发票代码
        strPDFURL = G_objService.SB_MyTrim(objRs.Fields("PDFURL").Value)  '发票文件URL
        lInvoiceDtlType = CInt(G_objService.SB_MyVal(objRs.Fields("InvoiceDtlType").Value))  '辅助账类型
        cvouchermoney = CDec(G_objService.SB_MyVal(objRs.Fields("vouchermoney").Value))  '红冲金额，自己给自己开
        strFeeOverCode = G_objService.SB_MyTrim(objRs.Fields("FeeOverCode").Value)  '费用结算性质码
        strInvoiceDtlNote = G_objService.SB_MyTrim(objRs.Fields("InvoiceDtlNote").Value)  '分录行摘要
        cTotalTaxAmount = CDec(G_objService.SB_MyVal(objRs.Fields("TotalTaxAmount").Value))  '费用税额
        dtInvoicedate = G_objService.DB_MyDate(objRs.Fields("Invoicedate").Value)  '开票日期

        objRs.Close()
        Return bRet

' An error partway through the reads leaves the fields assigned before it holding the new row's
' values while the rest keep their old ones; the recordset is closed only if still open.
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not objRs Is Nothing AndAlso objRs.State <> ADODB.ObjectStateEnum.adStateClosed Then
            objRs.Close()
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes every column from the current fields, not only the changed ones. Strings go through
    ''' SB_FormatSQLString inside single quotes, numbers use VB's default text conversion, and the
    ''' date uses a fixed pattern. Example: InvoiceID 12 contributes "InvoiceID =12,".
    ''' </summary>
    Public Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcInvoiceDtl Set "

        strSQL = strSQL & "InvoiceID =" & lInvoiceID & ","          '开票主表编号
        strSQL = strSQL & "InvoiceDtlFlowNo ='" & G_objService.SB_FormatSQLString(strInvoiceDtlFlowNo) & "',"
        strSQL = strSQL & "FPHM ='" & G_objService.SB_FormatSQLString(strFPHM) & "',"          '发票号码
        strSQL = strSQL & "FPDM ='" & G_objService.SB_FormatSQLString(strFPDM) & "',"          '发票代码
        strSQL = strSQL & "DtlCurrencyType =" & lDtlCurrencyType & ","          '不含税费用币种
        strSQL = strSQL & "DtlFeeTypeName ='" & G_objService.SB_FormatSQLString(strDtlFeeTypeName) & "',"          '不含税费用名称
        strSQL = strSQL & "DtlFeeAmount =" & cDtlFeeAmount & ","          '不含税费用金额
        strSQL = strSQL & "YFPHM ='" & G_objService.SB_FormatSQLString(strYFPHM) & "',"          '原发票号码
        strSQL = strSQL & "YFPDM ='" & G_objService.SB_FormatSQLString(strYFPDM) & "',"          '原发票代码
        strSQL = strSQL & "PDFURL ='" & G_objService.SB_FormatSQLString(strPDFURL) & "',"          '发票文件URL
        strSQL = strSQL & "InvoiceDtlType =" & lInvoiceDtlType & ","          '辅助账类型
        strSQL = strSQL & "vouchermoney =" & cvouchermoney & ","          '红冲金额，自己给自己开
        strSQL = strSQL & "FeeOverCode ='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"          '费用结算性质码
        strSQL = strSQL & "InvoiceDtlNote ='" & G_objService.SB_FormatSQLString(strInvoiceDtlNote) & "',"          '分录行摘要
        strSQL = strSQL & "TotalTaxAmount =" & cTotalTaxAmount & ","          '费用税额
        ' This is the only assignment without a trailing comma; a column added after it must move
        ' the comma so the SET list stays valid.
        strSQL = strSQL & "Invoicedate ='" & Format(dtInvoicedate, "yyyy-MM-dd HH:mm:ss") & "'"          '开票日期

        ' The WHERE clause uses InvoiceDtlID, so the object must hold the key of the row it came
        ' from.
        strSQL = strSQL & " Where InvoiceDtlID =" & lInvoiceDtlID

        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same 16 entries in the same order.
    ''' InvoiceDtlID is left out; SaveToDB takes the new key from DB_GetInsertID.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcInvoiceDtl ("

        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "InvoiceDtlFlowNo,"
        strSQL = strSQL & "FPHM,"
        strSQL = strSQL & "FPDM,"
        strSQL = strSQL & "DtlCurrencyType,"
        strSQL = strSQL & "DtlFeeTypeName,"
        strSQL = strSQL & "DtlFeeAmount,"
        strSQL = strSQL & "YFPHM,"
        strSQL = strSQL & "YFPDM,"
        strSQL = strSQL & "PDFURL,"
        strSQL = strSQL & "InvoiceDtlType,"
        strSQL = strSQL & "vouchermoney,"
        strSQL = strSQL & "FeeOverCode,"
        strSQL = strSQL & "InvoiceDtlNote,"
        strSQL = strSQL & "TotalTaxAmount,"
        strSQL = strSQL & "Invoicedate"
        strSQL = strSQL & ") Values("

        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceDtlFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFPHM) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFPDM) & "',"
        strSQL = strSQL & lDtlCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDtlFeeTypeName) & "',"
        strSQL = strSQL & cDtlFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strYFPHM) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strYFPDM) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPDFURL) & "',"
        strSQL = strSQL & lInvoiceDtlType & ","
        strSQL = strSQL & cvouchermoney & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceDtlNote) & "',"
        strSQL = strSQL & cTotalTaxAmount & ","
        ' The date is written as text in yyyy-MM-dd HH:mm:ss form, the same pattern GetUpdateSQL
        ' uses, so 1900-01-01 is inserted as "1900-01-01 00:00:00" when never set.
        strSQL = strSQL & "'" & Format(dtInvoicedate, "yyyy-MM-dd HH:mm:ss") & "'"
        strSQL = strSQL & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every data field and the status to New but keeps strErrorMsg and G_objService; bCopy
    ''' is not read by this body.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew

        lInvoiceDtlID = -1
        lInvoiceID = -1
        strInvoiceDtlFlowNo = ""
        strFPHM = ""
        strFPDM = ""
        lDtlCurrencyType = 0
        strDtlFeeTypeName = ""
        cDtlFeeAmount = 0
        strYFPHM = ""
        strYFPDM = ""
        strPDFURL = ""
        lInvoiceDtlType = 0
        cvouchermoney = 0
        strFeeOverCode = ""
        strInvoiceDtlNote = ""
        cTotalTaxAmount = 0
        ' Dates have no empty value, so 1900-01-01 stands for not set and is what GetInsertSQL
        ' writes when no date was given.
        dtInvoicedate = CDate("1900-01-01")
    End Sub

    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Only a loaded object moves to Update; a New object stays New so SaveToDB still inserts, and
    ''' Update and Delete are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatusNew
            Case SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusLoadFromDB
                lObjStatus = SysObjStatusConstants.SysObjStatusUpdate
            Case SysObjStatusConstants.SysObjStatusDelete
        End Select
    End Sub
End Class
