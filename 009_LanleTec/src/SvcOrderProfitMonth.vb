' Keeps one monthly order-profit row from the SvcOrderProfitMonth table in memory and moves it to
' and from the database through the service passed to SetService. LoadFromDB fills the fields from
' a SELECT by key, and the property setters then mark the object as changed. SaveToDB picks INSERT
' or UPDATE from that status, so the status decides whether a save writes anything at all.
' CopyFromDB turns a loaded row into an unsaved duplicate, and Delete removes a row by key.
' SetService must succeed before any load, save or delete, because every query goes through the
' stored service.
Option Explicit On
''' <summary>
''' SvcOrderProfitMonth: 订单月利润
''' </summary>
Public Class SvcOrderProfitMonth
    Inherits CalvoBex.SysBaseCargo
    '--------------------------------------
    ' Service Common
    '--------------------------------------
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' A service whose database is not connected is refused and nothing is stored, so the
        ' caller must check the result before using the object.
        If objSvc.DB_IsConnect = False Then Return False
        ' Every query in this class runs through this stored service, including the second object
        ' that Delete builds to check its key.
        G_objService = objSvc
        Return True
    End Function
    '--------------------------------------
    ' Object Data
    '--------------------------------------
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants  '对象状态
    ''' <summary>
    ''' Set only when an operation fails and never cleared on success, so ErrorMessage can still
    ''' hold text from an earlier failure.
    ''' </summary>
    Private strErrorMsg As String   ' 错误信息
    '相对于库文件中的字段 ------- Start
    Private lOrderProfitMonthID As Integer   '  INT NOT NULL AUTO_INCREMENT COMMENT '主关键字编号' ,
    ''' <summary>
    ''' Ints that refer to other records use -1 for "none", both here and in ClearData.
    ''' </summary>
    Private lOrderBillID As Integer   '  INT NOT NULL DEFAULT -1 COMMENT '所属单据编号' ,
    Private dtProfitDate As DateTime   ' DATETIME NOT NULL DEFAULT '1900-01-01' COMMENT '查询时间(利润核算的区间...设置了核算及结转账期时要勾除掉此月份及此月份之前的所有利润单(所有此编号的利润)' ,
    Private cMonProfit As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '月利润额(RMB 外币用结算汇率转为计费货币表示)' ,
    Private strMonNote As String   ' VARCHAR(256) NOT NULL DEFAULT '' COMMENT '月利润说明' ,
    Private strMakingPersonNo As String   ' VARCHAR(16) NOT NULL DEFAULT '' COMMENT '制作人' ,
    Private dtMakingDate As DateTime   ' DATETIME NOT NULL DEFAULT '1900-01-01' COMMENT '制作日期' ,
    Private cMonOldProfit As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '保留利润(RMB 外币用结算汇率转为计费货币表示)' ,
    Private cIncomeRMB As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '获得的收入(列成本科目的第一级的款项之收入)(RMB)' ,
    Private cCostRMB As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '开销的收入(列入成本的对应科目明细获得的应付(SvcFundBill.TargetType之fundbillPBType_OrderBill的款金额之和))(RMB)  ' ,
    Private cIncomeUSD As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '获得的收入(列成本科目的第一级的款项之收入)(USD)' ,
    Private cCostUSD As Decimal   ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '开销的收入(列入成本的对应科目明细获得的应付(SvcFundBill.TargetType之fundbillPBType_OrderBill的款金额之和))(USD)' ,
    Private strInvoiceCode As String   ' VARCHAR(64) NOT NULL DEFAULT '' COMMENT '发票编号' ,
    Private cUSDExchangeRate As Decimal   ' DECIMAL(10,2) NOT NULL DEFAULT -1 COMMENT '当前汇率：获取原单(SvcOrderBill)中的计费货币的汇率)' ,
    Private lMonthProfitID As Integer   ' INT NOT NULL DEFAULT -1 COMMENT '(父单编号)所属月利润编号(SvcMonthProfit.MonthProfitID)' ,
    Private lHBillID As Integer   ' INT NOT NULL DEFAULT -1 COMMENT '所属小单编号' ,
    Private strZhangqi As String   ' VARCHAR(8) NOT NULL DEFAULT '' COMMENT '账期(格式:YYYYMM)' 
    '相对于库文件中的字段 -------  End 

    Public Sub New()
        ' A new object starts through ClearData, with key -1 and status 0 (New), so its first
        ' SaveToDB inserts.
        SetDefaultNew()
    End Sub

    '--------------------------------------
    ' Property
    '--------------------------------------
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Assigns the status directly without going through ChangeObjStatus, so a caller can
            ' force any state, including one that SaveToDB rejects.
            If lObjStatus <> value Then lObjStatus = value
        End Set
    End Property
    Public ReadOnly Property ErrorMessage As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Public Property OrderProfitMonthID As Integer
        Get
            Return lOrderProfitMonthID
        End Get
        Set(ByVal value As Integer)
            ' Setting the key does not mark the object as changed; it is mainly a way to pick the
            ' row that LoadFromDB, CopyFromDB or Delete use when called without a key.
            lOrderProfitMonthID = value
        End Set
    End Property

    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal value As Integer)
            ' Every data setter follows this pattern: it marks the object only when the value
            ' really changes, so assigning the same value again leaves a Normal object Normal and
            ' a later save runs no UPDATE.
            If lOrderBillID <> value Then
                lOrderBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProfitDate As DateTime
        Get
            Return dtProfitDate
        End Get
        Set(ByVal value As DateTime)
            If dtProfitDate <> value Then
                dtProfitDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonProfit As Decimal
        Get
            Return cMonProfit
        End Get
        Set(ByVal value As Decimal)
            If cMonProfit <> value Then
                cMonProfit = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonNote As String
        Get
            Return strMonNote
        End Get
        Set(ByVal value As String)
            If strMonNote <> value Then
                strMonNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate As DateTime
        Get
            Return dtMakingDate
        End Get
        Set(ByVal value As DateTime)
            If dtMakingDate <> value Then
                dtMakingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonOldProfit As Decimal
        Get
            Return cMonOldProfit
        End Get
        Set(ByVal value As Decimal)
            If cMonOldProfit <> value Then
                cMonOldProfit = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeRMB As Decimal
        Get
            Return cIncomeRMB
        End Get
        Set(ByVal value As Decimal)
            If cIncomeRMB <> value Then
                cIncomeRMB = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostRMB As Decimal
        Get
            Return cCostRMB
        End Get
        Set(ByVal value As Decimal)
            If cCostRMB <> value Then
                cCostRMB = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeUSD As Decimal
        Get
            Return cIncomeUSD
        End Get
        Set(ByVal value As Decimal)
            If cIncomeUSD <> value Then
                cIncomeUSD = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostUSD As Decimal
        Get
            Return cCostUSD
        End Get
        Set(ByVal value As Decimal)
            If cCostUSD <> value Then
                cCostUSD = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal value As String)
            If strInvoiceCode <> value Then
                strInvoiceCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(ByVal value As Decimal)
            If cUSDExchangeRate <> value Then
                cUSDExchangeRate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonthProfitID As Integer
        Get
            Return lMonthProfitID
        End Get
        Set(ByVal value As Integer)
            If lMonthProfitID <> value Then
                lMonthProfitID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Zhangqi As String
        Get
            Return strZhangqi
        End Get
        Set(ByVal value As String)
            If strZhangqi <> value Then
                strZhangqi = value
                ChangeObjStatus()
            End If
        End Set
    End Property
    '--------------------------------------
    ' Public Functions
    '--------------------------------------
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'LoadFromDB: Load Data From DB
        '----------------------
        If lKey < 0 Then lKey = lOrderProfitMonthID
        ' With no argument the current key is used; if both are negative the call fails before any
        ' query and the fields are left untouched.
        If lKey < 0 Then Return False
        ' LoadDataFromDB does not set the key itself, so it is stored only after the row has been
        ' read.
        If LoadDataFromDB(lKey) Then
            lOrderProfitMonthID = lKey
            ' A successful load leaves the object Normal, so the next SaveToDB sends nothing
            ' until a property is changed.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
            Return True
        Else
            ' A failed load wipes every field, including the key (back to -1) and the status (back
            ' to New), even if part of the row had already been copied in before an error.
            ClearData(False)
            Return False
        End If
    End Function

    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Same key rules as LoadFromDB: no argument means the current key, and a negative result
        ' fails with no change.
        If lKey < 0 Then lKey = lOrderProfitMonthID
        If lKey < 0 Then Return False
        ' Same key and unchanged data: the fields already match the row, so only the status flips
        ' to New and no query runs. The key is cleared as on the load path, and SaveToDB sets
        ' the inserted ID.
        If lKey = lOrderProfitMonthID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal Then
            lOrderProfitMonthID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            Return True
        End If
        ' When the key differs or the object has unsaved edits, the row is read again, so those
        ' edits are lost. For example, an object loaded with ID 7 and then edited is reloaded from
        ' row 7 before it becomes a copy.
        If LoadFromDB(lKey) Then
            lOrderProfitMonthID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
            Return True
        Else
            Return False
        End If
    End Function


    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty
        Try
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                    strSQL = GetInsertSQL()
                    ' The insert returns the new auto-increment ID, which becomes the key; a
                    ' result of 0 or less counts as failure.
                    lOrderProfitMonthID = G_objService.DB_GetInsertID(strSQL, False)
                    '设置键值....
                    If lOrderProfitMonthID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                        Return True
                    Else
                        ' On failure the status stays New, so calling SaveToDB again sends another
                        ' INSERT, and the key keeps the non-positive value that came back.
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Change
                    strSQL = GetUpdateSQL()
                    ' The UPDATE finds its row by the current key, so this path assumes the object
                    ' came from LoadFromDB or an earlier insert.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal
                    ' Nothing has changed since the last load or save, so no SQL runs and the call
                    ' still succeeds.
                    Return True
                Case Else
                    ' Reached for the Del status or any value outside the three handled ones; no
                    ' SQL runs.
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        Dim strSQL As String = String.Empty
        If lKey < 0 Then lKey = lOrderProfitMonthID
        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If
        ' The row is read into a second object before deleting, so a missing key fails without
        ' running DELETE and this object's fields stay as they are.
        Dim objChk As New SvcOrderProfitMonth
        ' The checking object shares this object's service, so it reads from the same connection
        ' that will run the DELETE.
        objChk.SetService(G_objService)
        If objChk.LoadFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If
        ' The key is an Integer, so the WHERE clause is a plain number built from it.
        strSQL = "Delete From SvcOrderProfitMonth Where OrderProfitMonthID= " & lKey
        Try
            ' Deleting a key other than this object's own leaves this object's fields and status
            ' as they are.
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' ClearData resets the key to -1 and the status to New, leaving a blank record
                ' that a later SaveToDB would insert, when the object's own row was deleted.
                If lKey = lOrderProfitMonthID Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New
                    ClearData(False)
                End If
                Return True
            Else
                strErrorMsg = "删除数据错误!"
                Return False
            End If
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function
    '--------------------------------------
    ' Private Functions
    '--------------------------------------
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim objRs As DataTable
        ' Reads every column and, below, uses only the first row returned.
        Dim strSQL As String = "Select * From SvcOrderProfitMonth Where OrderProfitMonthID= " & lKey

        Try
            objRs = G_objService.DB_ExecSelectSQLTable(strSQL, False)
            ' A null table or an empty result, such as a key with no row, both count as "not
            ' found" without raising an error.
            If objRs Is Nothing Then Return False
            If objRs.Rows.Count = 0 Then Return False
            '-------------------------------------
            lOrderBillID = G_objService.SB_MyVal(objRs.Rows(0)("OrderBillID")) 'lOrderBillID ' INT
            dtProfitDate = G_objService.DB_MyDate(objRs.Rows(0)("ProfitDate")) 'dtProfitDate ' DATETIME
            cMonProfit = G_objService.SB_MyVal(objRs.Rows(0)("MonProfit")) 'cMonProfit ' DECIMAL(14, 2)
            strMonNote = G_objService.SB_MyTrim(objRs.Rows(0)("MonNote")) 'strMonNote ' VARCHAR(-1)
            strMakingPersonNo = G_objService.SB_MyTrim(objRs.Rows(0)("MakingPersonNo")) 'strMakingPersonNo ' VARCHAR(-1)
            dtMakingDate = G_objService.DB_MyDate(objRs.Rows(0)("MakingDate")) 'dtMakingDate ' DATETIME
            cMonOldProfit = G_objService.SB_MyVal(objRs.Rows(0)("MonOldProfit")) 'cMonOldProfit ' DECIMAL(14, 2)
            cIncomeRMB = G_objService.SB_MyVal(objRs.Rows(0)("IncomeRMB")) 'cIncomeRMB ' DECIMAL(14, 2)
            cCostRMB = G_objService.SB_MyVal(objRs.Rows(0)("CostRMB")) 'cCostRMB ' DECIMAL(14, 2)
            cIncomeUSD = G_objService.SB_MyVal(objRs.Rows(0)("IncomeUSD")) 'cIncomeUSD ' DECIMAL(14, 2)
            cCostUSD = G_objService.SB_MyVal(objRs.Rows(0)("CostUSD")) 'cCostUSD ' DECIMAL(14, 2)
            strInvoiceCode = G_objService.SB_MyTrim(objRs.Rows(0)("InvoiceCode")) 'strInvoiceCode ' VARCHAR(-1)
            cUSDExchangeRate = G_objService.SB_MyVal(objRs.Rows(0)("USDExchangeRate")) 'cUSDExchangeRate ' DECIMAL(10, 2)
            lMonthProfitID = G_objService.SB_MyVal(objRs.Rows(0)("MonthProfitID")) 'lMonthProfitID ' INT
            lHBillID = G_objService.SB_MyVal(objRs.Rows(0)("HBillID")) 'lHBillID ' INT
            strZhangqi = G_objService.SB_MyTrim(objRs.Rows(0)("Zhangqi")) 'strZhangqi ' VARCHAR(-1)
        Catch ex As Exception
            ' A failed read is logged through the service's debug writer under this method's name,
            ' and only False reaches the caller; ErrorMessage is not set here.
            G_objService.Sys_WriteDebug("SvcOrderProfitMonth.LoadDataFromDB", ex.Message)
            Return False
        End Try

        ' The status is left alone here; LoadFromDB sets it to Normal after the key is stored.
        Return True
    End Function

    Public Function GetUpdateSQL() As String
        ' Every column is written back, not only the ones that changed, so a single edited
        ' property still rewrites the whole row.
        Dim strSQL As String = "Update SvcOrderProfitMonth Set "
        strSQL &= "OrderBillID =" & lOrderBillID & ","
        ' Dates are sent as quoted text in year-month-day hour:minute:second form; the same format
        ' is used in GetInsertSQL.
        strSQL &= "ProfitDate ='" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MonProfit =" & cMonProfit & ","
        ' Text fields go through the service's SB_FormatSQLString before being placed inside
        ' single quotes.
        strSQL &= "MonNote ='" & G_objService.SB_FormatSQLString(strMonNote) & "',"
        strSQL &= "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= "MonOldProfit =" & cMonOldProfit & ","
        strSQL &= "IncomeRMB =" & cIncomeRMB & ","
        strSQL &= "CostRMB =" & cCostRMB & ","
        strSQL &= "IncomeUSD =" & cIncomeUSD & ","
        strSQL &= "CostUSD =" & cCostUSD & ","
        strSQL &= "InvoiceCode ='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL &= "USDExchangeRate =" & cUSDExchangeRate & ","
        strSQL &= "MonthProfitID =" & lMonthProfitID & ","
        strSQL &= "HBillID =" & lHBillID & ","
        strSQL &= "Zhangqi ='" & G_objService.SB_FormatSQLString(strZhangqi) & "'"
        ' The key is not in the SET list, so an update can never change which row this object maps
        ' to.
        strSQL &= " Where OrderProfitMonthID =" & lOrderProfitMonthID
        Return strSQL
    End Function

    Public Function GetInsertSQL() As String
        ' OrderProfitMonthID is left out, so the database assigns it and SaveToDB reads it back
        ' through DB_GetInsertID.
        Dim strSQL As String = "Insert Into SvcOrderProfitMonth ("
        strSQL &= "OrderBillID,"
        strSQL &= "ProfitDate,"
        strSQL &= "MonProfit,"
        strSQL &= "MonNote,"
        strSQL &= "MakingPersonNo,"
        strSQL &= "MakingDate,"
        strSQL &= "MonOldProfit,"
        strSQL &= "IncomeRMB,"
        strSQL &= "CostRMB,"
        strSQL &= "IncomeUSD,"
        strSQL &= "CostUSD,"
        strSQL &= "InvoiceCode,"
        strSQL &= "USDExchangeRate,"
        strSQL &= "MonthProfitID,"
        strSQL &= "HBillID,"
        strSQL &= "Zhangqi"
        strSQL &= ") Values("
        ' The values must follow the same order as the 16 column names above; moving one list
        ' without the other would put data into the wrong columns.
        strSQL &= lOrderBillID & ","
        strSQL &= "'" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= cMonProfit & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMonNote) & "',"
        strSQL &= "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL &= "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL &= cMonOldProfit & ","
        strSQL &= cIncomeRMB & ","
        strSQL &= cCostRMB & ","
        strSQL &= cIncomeUSD & ","
        strSQL &= cCostUSD & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL &= cUSDExchangeRate & ","
        strSQL &= lMonthProfitID & ","
        strSQL &= lHBillID & ","
        strSQL &= "'" & G_objService.SB_FormatSQLString(strZhangqi) & "'"
        strSQL &= ")"
        Return strSQL
    End Function
    '--------------------------------------
    ' Share Functions
    '--------------------------------------
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Status 0 is New, matching the value noted in ChangeObjStatus, so after clearing,
        ' SaveToDB inserts the blank record.
        lObjStatus = 0
        lOrderProfitMonthID = -1      ' INT NOT NULL AUTO_INCREMENT COMMENT '主关键字编号' ,
        lOrderBillID = -1      ' INT NOT NULL DEFAULT -1 COMMENT '所属单据编号' ,
        dtProfitDate = "1900-01-01"      ' DATETIME NOT NULL DEFAULT '1900-01-01' COMMENT '查询时间(利润核算的区间...设置了核算及结转账期时要勾除掉此月份及此月份之前的所有利润单(所有此编号的利润)' ,
        cMonProfit = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '月利润额(RMB 外币用结算汇率转为计费货币表示)' ,
        strMonNote = ""      ' VARCHAR(256) NOT NULL DEFAULT '' COMMENT '月利润说明' ,
        strMakingPersonNo = ""      ' VARCHAR(16) NOT NULL DEFAULT '' COMMENT '制作人' ,
        dtMakingDate = "1900-01-01"      ' DATETIME NOT NULL DEFAULT '1900-01-01' COMMENT '制作日期' ,
        cMonOldProfit = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '保留利润(RMB 外币用结算汇率转为计费货币表示)' ,
        cIncomeRMB = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '获得的收入(列成本科目的第一级的款项之收入)(RMB)' ,
        cCostRMB = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '开销的收入(列入成本的对应科目明细获得的应付(SvcFundBill.TargetType之fundbillPBType_OrderBill的款金额之和))(RMB)  ' ,
        cIncomeUSD = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '获得的收入(列成本科目的第一级的款项之收入)(USD)' ,
        cCostUSD = 0      ' DECIMAL(14,2) NOT NULL DEFAULT 0 COMMENT '开销的收入(列入成本的对应科目明细获得的应付(SvcFundBill.TargetType之fundbillPBType_OrderBill的款金额之和))(USD)' ,
        strInvoiceCode = ""      ' VARCHAR(64) NOT NULL DEFAULT '' COMMENT '发票编号' ,
        ' Cleared to 0, so an insert from a cleared object writes 0 here rather than leaving the
        ' column to its own default.
        cUSDExchangeRate = 0      ' DECIMAL(10,2) NOT NULL DEFAULT -1 COMMENT '当前汇率：获取原单(SvcOrderBill)中的计费货币的汇率)' ,
        lMonthProfitID = -1      ' INT NOT NULL DEFAULT -1 COMMENT '(父单编号)所属月利润编号(SvcMonthProfit.MonthProfitID)' ,
        lHBillID = -1      ' INT NOT NULL DEFAULT -1 COMMENT '所属小单编号' ,
        strZhangqi = ""
    End Sub

    Private Sub SetDefaultNew()
        ' The constructor's only setup step, so a fresh object and a cleared one hold the same
        ' values.
        ClearData(False)
    End Sub

    Private Sub ChangeObjStatus()
        ' Only Normal moves to Change. A New object stays New so its first save is still an
        ' INSERT, and Change and Del are left as they are.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_New      ' = 0 ,
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Change   ' = 2 ,
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Normal   ' = 1 ,
                ' From here SaveToDB sends an UPDATE on its next call.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Change   ' = 2 ,
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatus_Del      ' = 3 ,
        End Select
    End Sub

End Class
