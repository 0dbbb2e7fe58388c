' Holds one row of the SvcOrderProfitMonth table, which stores an order's monthly profit, together
' with the SvcOrderProfit row that MonthProfitID points to, and runs two period jobs over accounts
' and order bills. SetService must come first, because every database method uses G_objService and
' the child object gets the same service. Property setters move a loaded record to the update
' state, and SaveToDB uses that state to choose between INSERT, UPDATE or nothing.
' MakeOrderBillOver passes accounts with FinCloseFlag=0 to MakeAccFinClose and closes order bills.
' MakeProfitMonth sums only accounts with FinCloseFlag>0 into one record per order bill.
Option Strict Off
Option Explicit On
Imports CalvoBex.SysConst
''' <summary>
''' Each instance tracks its own status in lObjStatus and its last error in strErrorMsg. None of
''' LoadFromDB, SaveToDB, Delete or the period jobs checks that G_objService has been set, so call
''' SetService before any of them.
''' </summary>
Public Class SvcOrderProfitMonth
    Inherits CalvoBex.SysBaseCargo ' 中文描述：月度利润表
    ' Remarks ------------------------------------------------------------------
    ' << 中文描述 >>
    ' 订单利润表模块组件
    ' 本月的累计利润和本月之前的累计利润和，在利润会计期发生变化的时间点记位存储。
    ' ------------------------------------------------------------------------
    ' << Group >> Enitity_Head
    ' 订单利润表模块组件
    ' ====================================================================
    ' << Head Define >>
    ' 定义实体类从属性
    ' Define Variables ---------------------------------------------------------
    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Handlers append ErrorToString to what is already here, while explicit failures overwrite it.
    ''' Nothing clears it on success, so read it only after a False result.
    ''' </summary>
    Private strErrorMsg As String

    ' 定义实体类自有变量
    Private lOrderProfitMonthID As Integer  '编号
    Private lOrderBillID As Integer         '订单号
    Private dtProfitDate As Date            '记录日期
    Private cMonProfit As Decimal           '统计本月利润
    Private strMonNote As String            '统计本月利润说明
    Private strMakingPersonNo As String     '制表人编号
    Private dtMakingDate As Date            '制表日期
    ''' <summary>
    ''' Only loaded, cleared and written back here. MakeProfitMonth never fills it, so a generated
    ''' record keeps whatever value it loaded or zero.
    ''' </summary>
    Private cMonOldProfit As Decimal        '截止本月之前的累计利润
    Private cIncomeRMB As Decimal           '本月收入(人民币)
    Private cCostRMB As Decimal             '本月成本(人民币)
    Private cIncomeUSD As Decimal           '本月收入(美元)
    Private cCostUSD As Decimal             '本月成本(美元)
    Private cUSDExchangeRate As Decimal     '汇率(美元)
    Private strInvoiceCode As String        '发票号码
    ''' <summary>
    ''' OrderProfitID of the linked SvcOrderProfit row, or -1 after ClearData. LoadFromDB loads the
    ''' child only when this is positive, Delete removes that row along with this one, and SaveToDB
    ''' saves the child again when it is positive.
    ''' </summary>
    Private lMonthProfitID As Integer       '月利润表格编号

    '增加引用类型的月利润表
    Private objProfit As New SvcOrderProfit
    '定义实体类自有变量 EndEntity Define-------------------------
    '定义实体类从属性 EndHead Define-----------------------------

    Public Sub New()
        ' 初始化默认值
        SetDefaultNew()
    End Sub

    ' <comment>
    ' 中文描述：模块组件设置系统参数
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean 'EntityServiceDim
        ' Purpose: 设置联结数据库，使objSvc成为实体对象的数据库联结，请联结到需配置表所在数据库
        ' Algorithm: 如果在数据库中，返回真，否则返回假、并设置错误信息
        ' Input: objSvc 服务器对象
        If objSvc.DB_IsConnect() Then   '判断数据库是否已经连接
            ' The previous service is replaced only when the new one reports a live connection. A
            ' failed call leaves the old G_objService in place.
            G_objService = objSvc
            ' The child uses the same service, so its own load and save go through this
            ' connection.
            objProfit.SetService(G_objService)
            SetService = True
        Else
            SetService = False '设置不成功
        End If

    End Function 'EntityServiceDim

    ' Property Declare ---------------------------------------------------------
    Public Property ObjStatus() As SysObjStatusConstants 'EntityProc
        ' Purpose: 实体状况属性读取
        '获取实体当前状态
        Get
            ' Returns the raw state. Callers can compare it with ObjStatusLoad to tell a freshly
            ' loaded record from one with unsaved edits.
            ObjStatus = lObjStatus
            '获取实体当前状态
        End Get
        Set(ByVal Value As SysObjStatusConstants) '获取实体当前状态
            '获取实体当前状态
            If lObjStatus <> Value Then '如果新状态不等于旧状态
                ' Setting the status directly skips ChangeObjStatus. Forcing ObjStatusUpdate on a
                ' loaded record makes the next SaveToDB issue an UPDATE even when no field
                ' changed.
                lObjStatus = Value
            End If '如果新状态不等于旧状态 End'获取实体当前状态

        End Set ' PSet

    End Property 'EntityProc

    Public ReadOnly Property ErrorMessage() As String '中文描述：实体错误信息属性
        ' Purpose: 实体错误信息属性
        ' Return : 实体模块最后发生的错误信息描述
        Get

            ' Holds the message from the most recent failure, which may be older than the current
            ' call.
            ErrorMessage = strErrorMsg
            '中文描述：返回实体模块最后发生的错误信息描述
        End Get

    End Property '中文描述：实体错误信息属性

    ' 以下是业务需要的属性
    Public Property OrderProfitMonthID() As Integer
        ' Purpose: 编号
        Get
            OrderProfitMonthID = lOrderProfitMonthID
        End Get
        Set(ByVal Value As Integer)

            ' Unlike the other setters, this one does not call ChangeObjStatus. It only chooses
            ' which row GetUpdateSQL targets and which key LoadFromDB, CopyFromDB and Delete use
            ' by default.
            lOrderProfitMonthID = Value

        End Set
    End Property

    Public Property OrderBillID() As Integer
        ' Purpose: 订单号
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter assigns and marks the record changed only when the value differs.
            ' Writing back the same value leaves a loaded record in ObjStatusLoad, so SaveToDB
            ' writes nothing.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProfitDate() As Date
        ' Purpose: 记录日期
        Get
            ProfitDate = dtProfitDate
        End Get
        Set(ByVal Value As Date)
            If dtProfitDate <> Value Then
                dtProfitDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonProfit() As Decimal
        ' Purpose: 统计本月利润
        Get
            MonProfit = cMonProfit
        End Get
        Set(ByVal Value As Decimal)
            If cMonProfit <> Value Then
                cMonProfit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonNote() As String
        ' Purpose: 统计本月利润说明
        Get
            MonNote = strMonNote
        End Get
        Set(ByVal Value As String)
            If strMonNote <> Value Then
                strMonNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        ' Purpose: 制表人编号
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As Date
        ' Purpose: 制表日期
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonOldProfit() As Decimal
        ' Purpose: 截止本月之前的累计利润
        Get
            MonOldProfit = cMonOldProfit
        End Get
        Set(ByVal Value As Decimal)
            If cMonOldProfit <> Value Then
                cMonOldProfit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeRMB() As Decimal
        ' Purpose: 本月收入(人民币)
        Get
            IncomeRMB = cIncomeRMB
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeRMB <> Value Then
                cIncomeRMB = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostRMB() As Decimal
        ' Purpose: 本月成本(人民币)
        Get
            CostRMB = cCostRMB
        End Get
        Set(ByVal Value As Decimal)
            If cCostRMB <> Value Then
                cCostRMB = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeUSD() As Decimal
        ' Purpose: 本月收入(美元)
        Get
            IncomeUSD = cIncomeUSD
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeUSD <> Value Then
                cIncomeUSD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CostUSD() As Decimal
        ' Purpose: 本月成本(美元)
        Get
            CostUSD = cCostUSD
        End Get
        Set(ByVal Value As Decimal)
            If cCostUSD <> Value Then
                cCostUSD = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDExchangeRate() As Decimal
        ' Purpose: 汇率(美元)
        Get
            USDExchangeRate = cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        ' Purpose: 发票号码
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonthProfitID() As Integer
        ' Purpose: 月利润表格编号
        Get
            MonthProfitID = lMonthProfitID
        End Get
        Set(ByVal Value As Integer)
            If lMonthProfitID <> Value Then
                lMonthProfitID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ' 增加引用类型的月利润表
    Public ReadOnly Property Obj_Profit() As SvcOrderProfit
        Get
            ' Returns the held instance itself. Edits made through it are saved by SaveToDB
            ' whenever lMonthProfitID is positive.
            Obj_Profit = objProfit
        End Get
    End Property

    ' Interface ----------------------------------------------------------------
    ' << Comment >>
    ' Purpose: 从数据库读入对象数据
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean   'EntityInterfaceProc
        ' Purpose: 如果当前对象还没有定义，用自己的标识读入数据到本对象
        ' Algorithm: 当前对象标识大于 0 ，库中编号等于用户输入对象标识，则读入当前对象，并返回真；
        '否则，返回假，否则，返回假。

        Dim rsData As ADODB.Recordset

        ' Any runtime error jumps to LoadLineProp, which clears the object and appends the error
        ' text.
        On Error GoTo LoadLineProp

        ' The default -1 means "use my own ID". After ClearData that ID is also -1, so the next
        ' test returns False without setting a message. A key of 0 passes through to the query.
        If lKey < 0 Then
            lKey = lOrderProfitMonthID
        End If

        If lKey < 0 Then
            Return False
        End If ' 判断键值是否为空

        LoadFromDB = False
        ' 判断数据库是否已经连接

        If G_objService.DB_IsConnect() Then   '判断数据库是否已经连接
            ' LoadDataFromDB fills the fields but not the ID or the status, so both are set here.
            If LoadDataFromDB((lKey)) Then '判断对象已经加载
                lOrderProfitMonthID = lKey
                LoadFromDB = True


                '加载月度的利润表信息
                If lMonthProfitID > 0 Then
                    ' The child's result is not checked. A missing SvcOrderProfit row still leaves
                    ' this load True.
                    objProfit.LoadFromDB(lMonthProfitID)
                End If
            Else
                '对象已经加载
                GoTo LoadLineProp
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LoadLineProp
        End If '判断数据库是否已经连接 End

        ' Setting ObjStatusLoad only after success lets later property changes switch the record
        ' to ObjStatusUpdate.
        lObjStatus = ObjStatusLoad
        Exit Function

' On failure every field is reset and the status returns to ObjStatusNew with ID -1, so a failed
' load never leaves half-filled data behind.
LoadLineProp:
        'PROTECT TS002 在程序中为了提高效率，不设置默认值，请通过上下文考虑设置，清禁止拷贝
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function

    End Function


    ' << Comment >>
    ' Purpose: 拷贝数据库数据对象，用于多重处理
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean   'EntityInterfaceProc
        ' Purpose: 如果当前对象还没有定义，用自己的标识读入数据到本对象
        ' Algorithm: 当前对象标识大于 0 ，库中编号等于用户输入对象标识，则读入当前对象，并返回真；
        '否则，返回假，否则，返回假。

        If lKey < 0 Then
            ' The same default-key rule applies as in LoadFromDB.
            lKey = lOrderProfitMonthID
        End If


        If lKey < 0 Then
            CopyFromDB = False ' 返回假
        Else

            '判断键值是否是已经加载的对象
            If (lKey = lOrderProfitMonthID And lObjStatus = ObjStatusLoad) Then
                ' An ID of -1 with ObjStatusNew makes the next SaveToDB insert a new row from
                ' these values instead of updating the source row.
                lOrderProfitMonthID = -1
                lObjStatus = ObjStatusNew
                CopyFromDB = True
            Else
                ' Otherwise the row is read first. A failed read leaves the object cleared, as
                ' LoadFromDB does.
                If LoadFromDB((lKey)) Then '判断对象已经加载
                    lOrderProfitMonthID = -1
                    lObjStatus = ObjStatusNew
                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If '判断对象已经加载 End
            End If '判断键值是否是已经加载的对象 End

        End If '判断对象已经加载 End

    End Function

    ' Purpose: 保持对象数据到数据库
    Public Function SaveToDB() As Boolean   'EntityInterfaceProc
        ' 保持对象,根据lobjstatus判断时新增，还是更新原来的数据
        ' 成功返回真，否则返回假，并设置错误信息

        Dim strSQL As String '更新、添加的SQL语句

        ' Runtime errors fall through to SaveToDBErr, which appends the error text and returns
        ' False.
        On Error GoTo SaveToDBErr

        If G_objService.DB_IsConnect() Then   '判断数据库是否已经连接

            Select Case lObjStatus
                ' New record. The child is saved first so its OrderProfitID can go into the
                ' MonthProfitID column of the insert. If that save fails, lMonthProfitID keeps its
                ' earlier value.
                Case ObjStatusNew
                    '保存月度的利润表信息
                    If objProfit.SaveToDB(0, -1) Then
                        lMonthProfitID = Obj_Profit.OrderProfitID()
                    End If


                    strSQL = GetInsertSQL() '获取插入SQL语句
                    ' DB_GetInsertID's result becomes this object's key, and any value of 0 or
                    ' less counts as a failed insert.
                    lOrderProfitMonthID = G_objService.DB_GetInsertID((strSQL), False)
                    '执行SQL语句
                    If lOrderProfitMonthID > 0 Then
                        lObjStatus = ObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo SaveToDBErr
                    End If
                ' Only records marked changed by ChangeObjStatus or the ObjStatus setter are
                ' rewritten. The WHERE clause uses lOrderProfitMonthID.
                Case ObjStatusUpdate
                    strSQL = GetUpdateSQL() ' 获取更新SQL语句

                    If G_objService.DB_ExecUpdateSQL((strSQL), False) Then
                        lObjStatus = ObjStatusLoad
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo SaveToDBErr
                    End If
                ' Unchanged loaded record: nothing is written to this table, but the child may
                ' still be saved below.
                Case ObjStatusLoad
                    SaveToDB = True
                ' Any other status, such as ObjStatusDeleted, is rejected with a message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo SaveToDBErr
            End Select


            '保存月度的利润表信息
            If lMonthProfitID > 0 Then
                objProfit.SaveToDB(0, -1)
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo SaveToDBErr
        End If
        ' Reaching here means the branch above already set SaveToDB to True.
        Exit Function
SaveToDBErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function ' 保持对象

    ' << Comment >>
    ' Purpose: 删除库中的对象数据
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean    'EntityInterfaceProc
        ' 删除当前对象在库中的数据，成功返回真，否则返回假，并设置错误信息
        Dim blnHaveData As Boolean, blnReturn As Boolean

        ' Starts empty so that, when there is no linked child, the batch holds only the second
        ' DELETE.
        Dim strSQL As String = ""
        On Error GoTo DeleteErr

        If lKey < 0 Then
            lKey = lOrderProfitMonthID
        End If

        ' Without a usable key the call stops early and sets a message, unlike LoadFromDB.
        If lKey < 0 Then
            '显示初始默认值

            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        blnHaveData = False

        If G_objService.DB_IsConnect() Then   '判断数据库是否已经连接
            ' The row is read into this object first, both to confirm it exists and to learn its
            ' MonthProfitID.
            If LoadDataFromDB((lKey)) Then '判断对象已经加载
                'PROTECT DA003
                '删除月度的利润表
                If lMonthProfitID > 0 Then
                    ' The child's DELETE comes first in the batch, separated from the next
                    ' statement by a line break, and both are sent in one DB_ExecUpdateSQL call.
                    strSQL = "Delete From SvcOrderProfit Where OrderProfitID= " & lMonthProfitID & vbCrLf
                End If

                strSQL = strSQL & "Delete From SvcOrderProfitMonth Where OrderProfitMonthID= " & lKey
                If G_objService.DB_ExecUpdateSQL((strSQL), False) Then
                    lObjStatus = ObjStatusNew
                    blnReturn = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo DeleteErr
                End If
                'PROTECT DA003
                blnHaveData = True
            End If

        Else
            strErrorMsg = "没有数据库联结!"
            GoTo DeleteErr
        End If
        ' The fields are cleared whether or not the row existed.
        ClearData()
        ' False with no new message means the key matched no row. True means both statements ran.
        Delete = blnHaveData
        Exit Function

DeleteErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ' Private Subs and Functions -----------------------------------------------
    ' << Comment >>
    ' Purpose: 读入数据库数据
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' 用户根据编号数据读入信息，成功返回真，没有此客户返回假，否则相应的设置错误信息
        Dim rsData As ADODB.Recordset      '记录集



        ' A recordset that is still open is closed in the handler.
        On Error GoTo LoadDataFromDBErr

        ' Selects every column of the row whose OrderProfitMonthID equals the key.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcOrderProfitMonth Where OrderProfitMonthID = " & lKey, False)

        ' A missing row returns False without a message. LoadFromDB then adds only ErrorToString
        ' to whatever message was already there.
        If rsData.EOF Then
            rsData.Close()
            LoadDataFromDB = False
            Exit Function
        End If

        LoadDataFromDB = True

        '加载以下信息

        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)                  '订单号
        dtProfitDate = G_objService.DB_MyDate(rsData.Fields("ProfitDate").Value)                  '记录日期
        cMonProfit = CDec(G_objService.SB_MyVal(rsData.Fields("MonProfit").Value))                '统计本月利润
        strMonNote = G_objService.SB_MyTrim(rsData.Fields("MonNote").Value)                       '统计本月利润说明
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)         '制表人编号
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)                  '制表日期
        cMonOldProfit = CDec(G_objService.SB_MyVal(rsData.Fields("MonOldProfit").Value))          '截止本月之前的累计利润
        cIncomeRMB = CDec(G_objService.SB_MyVal(rsData.Fields("IncomeRMB").Value))                '本月收入(人民币)
        cCostRMB = CDec(G_objService.SB_MyVal(rsData.Fields("CostRMB").Value))                    '本月成本(人民币)
        cIncomeUSD = CDec(G_objService.SB_MyVal(rsData.Fields("IncomeUSD").Value))                '本月收入(美元)
        cCostUSD = CDec(G_objService.SB_MyVal(rsData.Fields("CostUSD").Value))                    '本月成本(美元)
        cUSDExchangeRate = CDec(G_objService.SB_MyVal(rsData.Fields("USDExchangeRate").Value))    '汇率(美元)
        strInvoiceCode = G_objService.SB_MyTrim(rsData.Fields("InvoiceCode").Value)               '发票号码
        lMonthProfitID = G_objService.SB_MyVal(rsData.Fields("MonthProfitID").Value)              '月利润表格编号
        ' The recordset is closed once all fields are copied.
        rsData.Close()

        Exit Function

LoadDataFromDBErr:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsData Is Nothing AndAlso rsData.State <> ADODB.ObjectStateEnum.adStateClosed Then rsData.Close()
        LoadDataFromDB = False
        Exit Function

    End Function


    ' 以下是个例
    Private Function GetUpdateSQL() As String
        ' 获取更新集合数据库数据表数据的字符串
        Dim strSQL As String
        ' Every column except the key is rewritten. Dates use a fixed yyyy-MM-dd HH:mm:ss text,
        ' and text columns pass through SB_FormatSQLString.
        strSQL = "Update SvcOrderProfitMonth Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "ProfitDate='" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MonProfit=" & cMonProfit & ","
        strSQL = strSQL & "MonNote='" & G_objService.SB_FormatSQLString(strMonNote) & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MonOldProfit=" & cMonOldProfit & ","
        strSQL = strSQL & "IncomeRMB=" & cIncomeRMB & ","
        strSQL = strSQL & "CostRMB=" & cCostRMB & ","
        strSQL = strSQL & "IncomeUSD=" & cIncomeUSD & ","
        strSQL = strSQL & "CostUSD=" & cCostUSD & ","
        strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        ' The last column has no trailing comma because the WHERE clause follows.
        strSQL = strSQL & "MonthProfitID=" & lMonthProfitID & ""


        ' Valid only after a load or an insert has set the key. With -1 the UPDATE matches no row.
        strSQL = strSQL & " Where OrderProfitMonthID=" & lOrderProfitMonthID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The key column is left out because its value comes back from DB_GetInsertID.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '获取插入集合数据库数据表数据的字符串
        Dim strSQL As String
        ' The column list and the value list must keep the same 14 entries in the same order.
        ' Adding a column means adding it in both places and in GetUpdateSQL.
        strSQL = "Insert Into SvcOrderProfitMonth ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ProfitDate,"
        strSQL = strSQL & "MonProfit,"
        strSQL = strSQL & "MonNote,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MonOldProfit,"
        strSQL = strSQL & "IncomeRMB,"
        strSQL = strSQL & "CostRMB,"
        strSQL = strSQL & "IncomeUSD,"
        strSQL = strSQL & "CostUSD,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "MonthProfitID"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & "'" & Format(dtProfitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cMonProfit & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMonNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cMonOldProfit & ","
        strSQL = strSQL & cIncomeRMB & ","
        strSQL = strSQL & cCostRMB & ","
        strSQL = strSQL & cIncomeUSD & ","
        strSQL = strSQL & cCostUSD & ","
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & lMonthProfitID & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

    ' << Comment >>
    ' Purpose: 清除数据缓冲区值
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' 清除数据缓冲区值
        lObjStatus = ObjStatusNew
        ' Setting -1 makes LoadFromDB, CopyFromDB and Delete with the default key stop early.
        lOrderProfitMonthID = -1     '编号
        lOrderBillID = -1     '订单号
        ' The cleared date is earlier than the threshold that MakeOrderBillOver and
        ' MakeProfitMonth reject.
        dtProfitDate = CDate("1900-01-01")     '记录日期
        cMonProfit = 0     '统计本月利润
        strMonNote = ""     '统计本月利润说明
        strMakingPersonNo = ""     '制表人编号
        dtMakingDate = CDate("1900-01-01")     '制表日期
        cMonOldProfit = 0     '截止本月之前的累计利润
        cIncomeRMB = 0     '本月收入(人民币)
        cCostRMB = 0     '本月成本(人民币)
        cIncomeUSD = 0     '本月收入(美元)
        cCostUSD = 0     '本月成本(美元)
        cUSDExchangeRate = 0     '汇率(美元)
        strInvoiceCode = ""     '发票号码
        ' With -1, LoadFromDB skips loading the child and SaveToDB skips the second save of the
        ' child.
        lMonthProfitID = -1  '月利润表格编号

    End Sub

    ''' <summary>
    ''' Called from the constructor, so a new instance starts in ObjStatusNew with every key at -1.
    ''' </summary>
    Private Sub SetDefaultNew()
        ' 清除数据缓冲区值
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only ObjStatusLoad moves, to ObjStatusUpdate. A new record stays new so its edits go into
    ''' the INSERT, and updated or deleted records keep their state.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' 根据当前状态进行转变
        Select Case lObjStatus
            Case ObjStatusNew
            Case ObjStatusUpdate
            Case ObjStatusLoad
                lObjStatus = ObjStatusUpdate
            Case ObjStatusDeleted
        End Select
    End Sub


    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ' 订单结束处理
    Public Function MakeOrderBillOver(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strDepartmentNo As String, ByVal strAttSQL As String) As Boolean
        ' 以下结转只能按月进行结转
        Dim lDate As Integer

        ' Rejects a start or end date before the threshold, which includes the cleared default, or
        ' an end date earlier than the start date.
        If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate("1910-01-01"), dtFromDate) < 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate("1910-01-01"), dtToDate) < 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtFromDate, dtToDate) < 0 Then
            strErrorMsg = "请检查开始日期和结束日期不能为空并且输入正确!"
            MakeOrderBillOver = False
            Exit Function
        End If

        ' Counts both ends. The 1st to the 31st gives 30+1 = 31 days and passes, while the 1st to
        ' the 1st of the next month after a 31-day month gives 32 and is rejected.
        lDate = DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtFromDate, dtToDate) + 1
        If lDate > 31 Then
            strErrorMsg = "结转周期不能超过一个月!"
            MakeOrderBillOver = False
            Exit Function
        End If

        '首先结转所有的辅助帐务
        Dim objSvcAcc As New SvcAccount
        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        objSvcAcc.SetService(G_objService)
        strSQL = "Select SvcAccount.AccountID From SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcOrderBill.OverFlag>0 And SvcAccount.AccountType!=0"
        ' Comparing MakingDate with the day after dtToDate includes the whole of dtToDate, for
        ' example entries made at 23:00 on that day. strAttSQL is appended as it stands, so it
        ' must be empty or begin with its own " And".
        strSQL = strSQL & " And SvcAccount.FinCloseFlag=0 And SvcAccount.MakingDate<'" & Format(DateAdd("d", 1, dtToDate), "yyyy-MM-dd") & "' " & strAttSQL
        ' Single quotes in the department number are doubled before it goes into the literal.
        If strDepartmentNo.Length > 0 Then
            strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & Replace(strDepartmentNo, "'", "''") & "'"
        End If
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsData.EOF
            ' MakeAccFinClose's result is not checked.
            objSvcAcc.MakeAccFinClose(rsData.Fields("AccountID").Value, dtToDate)
            rsData.MoveNext()
        Loop

        '其次结转订单，这里结转的是账期和帐面并存的
        Dim objOBL As New SvcOrderBill
        objOBL.SetService(G_objService)

        ' The second phase finds order bills with OverFlag=0 that have AccountType=0 accounts
        ' printed in the range, one row per bill with its latest PrintDate.
        strSQL = "Select SvcAccount.OrderBillID,Max(PrintDate) AS MaxPrintDate from SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcOrderBill.OverFlag=0 And SvcAccount.AccountType=0"
        ' The upper bound uses 23:59:59 so prints made late on dtToDate are included.
        strSQL = strSQL & " And SvcAccount.PrintDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And SvcAccount.PrintDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "' " & strAttSQL
        If strDepartmentNo.Length > 0 Then
            strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & Replace(strDepartmentNo, "'", "''") & "'"
        End If
        strSQL = strSQL & " Group By SvcAccount.OrderBillID"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsData.EOF
            ' Each bill is passed to OverOBL with its latest print date converted by GetShowDate.
            objOBL.OverOBL(2, 1, CStr(rsData.Fields("OrderBillID").Value), G_objService.GetShowDate(CDate(rsData.Fields("MaxPrintDate").Value)))
            ' Then that bill's remaining open accounts are closed.
            SubMakeOBLAccFinClose(rsData.Fields("OrderBillID").Value, dtToDate)
            rsData.MoveNext()
        Loop

        ' True only means both loops finished. Failures of the individual calls do not change it.
        MakeOrderBillOver = True
    End Function

    ''' <summary>
    ''' Unlike the first phase, this query has no OverFlag or strAttSQL filter and is limited to one
    ''' order bill.
    ''' </summary>
    Private Sub SubMakeOBLAccFinClose(ByVal lOBLID As Integer, ByVal dtToDate As Date)
        ' 结转订单下的所有帐面不确定的财务帐期帐务
        Dim objSvcAcc As New SvcAccount
        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        objSvcAcc.SetService(G_objService)
        strSQL = "Select SvcAccount.AccountID From SvcAccount,SvcOrderBill "
        strSQL = strSQL & " Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID and SvcAccount.AccountID>0 And SvcAccount.AccountType!=0"
        ' The same cut-off applies: accounts made up to the end of dtToDate.
        strSQL = strSQL & " And SvcAccount.FinCloseFlag=0 And SvcAccount.MakingDate<'" & Format(DateAdd("d", 1, dtToDate), "yyyy-MM-dd") & "' "
        strSQL = strSQL & " And (SvcAccount.OrderBillID=" & lOBLID & ")"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsData.EOF
            objSvcAcc.MakeAccFinClose(rsData.Fields("AccountID").Value, dtToDate)
            rsData.MoveNext()
        Loop
    End Sub


    '生成月度利润表
    Public Function MakeProfitMonth(ByVal dtFromDate As Date, ByVal dtToDate As Date, ByVal strDepartmentNo As String, ByVal strAttSQL As String) As Boolean
        ' 以下结转只能按月进行结转
        Dim lDate As Integer

        ' A fresh instance is used for each order bill, so this object's own fields are never
        ' touched by the job.
        Dim objProfitMonth As SvcOrderProfitMonth
        Dim lProfitMonthID As Integer
        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        ' Same date checks as MakeOrderBillOver.
        If DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate("1910-01-01"), dtFromDate) < 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Day, CDate("1910-01-01"), dtToDate) < 0 Or DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtFromDate, dtToDate) < 0 Then
            strErrorMsg = "请检查开始日期和结束日期不能为空并且输入正确!"
            MakeProfitMonth = False
            Exit Function
        End If

        ' Same inclusive count: at most 31 days.
        lDate = DateDiff(Microsoft.VisualBasic.DateInterval.Day, dtFromDate, dtToDate) + 1
        If lDate > 31 Then
            strErrorMsg = "结转周期不能超过一个月!"
            MakeProfitMonth = False
            Exit Function
        End If

        '生成月度利润表
        strSQL = "Select SvcAccount.OrderBillID,"
        ' Per order bill, TotalFeeAmount is split by CurrencyType (0, 1, 3) and by
        ' CreditDebitType. Type 1 sums become income and type 0 sums become cost in the loop
        ' below.
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 0 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitRMB,"
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 0 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditRMB,"
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 1 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitUSD,"
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 1 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditUSD,"
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 3 THEN CASE CreditDebitType WHEN 1 then TotalFeeAmount END END) AS DebitEUR,"
        strSQL = strSQL & "SUM(CASE CurrencyType WHEN 3 THEN CASE CreditDebitType WHEN 0 then TotalFeeAmount END END) AS CreditEUR,Max(FinCloseDate) AS MaxCloseDate "
        ' Only accounts already closed (FinCloseFlag>0) with a FinCloseDate in the range are
        ' counted. MaxCloseDate becomes the ProfitDate of a new record.
        strSQL = strSQL & " From SvcAccount,SvcOrderBill Where SvcAccount.OrderBillID=SvcOrderBill.OrderBillID And SvcAccount.FinCloseFlag>0"
        strSQL = strSQL & " And FinCloseDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And FinCloseDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "' " & strAttSQL
        If strDepartmentNo.Length > 0 Then
            strSQL = strSQL & " And SvcOrderBill.DepartmentNo='" & Replace(strDepartmentNo, "'", "''") & "'"
        End If
        strSQL = strSQL & " Group By SvcAccount.OrderBillID"

        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        Do While Not rsData.EOF
            objProfitMonth = New SvcOrderProfitMonth
            objProfitMonth.SetService(G_objService)
            ' Looks for an existing monthly record of this bill in the same range, so rerunning a
            ' period updates that record instead of inserting a second one.
            lProfitMonthID = SubGetOrderProfitMonthID(G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value), dtFromDate, dtToDate)
            If lProfitMonthID > 0 Then
                ' A loaded record keeps its stored ProfitDate, MakingDate and MakingPersonNo. Only
                ' the amounts below are refreshed.
                If Not objProfitMonth.LoadFromDB(lProfitMonthID) Then
                    strErrorMsg = objProfitMonth.ErrorMessage
                    MakeProfitMonth = False
                    ' Stops at the first failed load and copies that instance's message.
                    Exit Function
                End If
            Else
                ' With no existing record, the fields are cleared and the bill, profit date,
                ' making date and maker number are filled in. Status stays ObjStatusNew, so
                ' SaveToDB inserts.
                objProfitMonth.ClearData()
                objProfitMonth.OrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
                objProfitMonth.ProfitDate = G_objService.DB_MyDate(rsData.Fields("MaxCloseDate").Value)
                objProfitMonth.MakingDate = Microsoft.VisualBasic.Now
                objProfitMonth.MakingPersonNo = G_objService.LG_GetParaStr(101)
            End If
            objProfitMonth.IncomeRMB = CDec(G_objService.SB_MyVal(rsData.Fields("DebitRMB").Value))
            objProfitMonth.CostRMB = CDec(G_objService.SB_MyVal(rsData.Fields("CreditRMB").Value))
            objProfitMonth.IncomeUSD = CDec(G_objService.SB_MyVal(rsData.Fields("DebitUSD").Value))
            objProfitMonth.CostUSD = CDec(G_objService.SB_MyVal(rsData.Fields("CreditUSD").Value))
            ' The first argument uses the same code as CurrencyType in the query (1 for the USD
            ' sums). The rate is looked up with ExchDate not later than the record's ProfitDate.
            objProfitMonth.USDExchangeRate = G_objService.SV_GetDefTsExchRate((1), 0, " And ExchDate<='" & Format(objProfitMonth.ProfitDate, "yyyy-MM-dd") & "'")
            ' Profit in RMB terms. With IncomeRMB 1000, CostRMB 400, IncomeUSD 100, CostUSD 30 and
            ' a rate of 7, the result is 600 + 70*7 = 1090. Writing the field directly skips
            ' ChangeObjStatus, so a loaded record is marked for update only if a setter above
            ' changed a value.
            objProfitMonth.cMonProfit = objProfitMonth.IncomeRMB - objProfitMonth.CostRMB + (objProfitMonth.IncomeUSD - objProfitMonth.CostUSD) * objProfitMonth.USDExchangeRate

            ' The same sums go into the linked child, which SaveToDB saves with this record.
            objProfitMonth.objProfit.IncomeRMB = CDec(G_objService.SB_MyVal(rsData.Fields("DebitRMB").Value))
            objProfitMonth.objProfit.CostRMB = CDec(G_objService.SB_MyVal(rsData.Fields("CreditRMB").Value))
            objProfitMonth.objProfit.IncomeUSD = CDec(G_objService.SB_MyVal(rsData.Fields("DebitUSD").Value))
            objProfitMonth.objProfit.CostUSD = CDec(G_objService.SB_MyVal(rsData.Fields("CreditUSD").Value))
            objProfitMonth.objProfit.USDExchangeRate = G_objService.SV_GetDefTsExchRate((1), 0, " And ExchDate<='" & Format(objProfitMonth.ProfitDate, "yyyy-MM-dd") & "'")

            ' EUR totals (CurrencyType 3) are kept only on the child, with rate code 3.
            objProfitMonth.objProfit.IncomeEUR = CDec(G_objService.SB_MyVal(rsData.Fields("DebitEUR").Value))
            objProfitMonth.objProfit.CostEUR = CDec(G_objService.SB_MyVal(rsData.Fields("CreditEUR").Value))
            objProfitMonth.objProfit.EURExchangeRate = G_objService.SV_GetDefTsExchRate((3), 0, " And ExchDate<='" & Format(objProfitMonth.ProfitDate, "yyyy-MM-dd") & "'")
            ' Adds EUR profit at the EUR rate. Continuing the example, income 50, cost 10 and a
            ' rate of 8 add 40*8 = 320, so the total is 1410.
            objProfitMonth.cMonProfit = objProfitMonth.cMonProfit + (objProfitMonth.objProfit.IncomeEUR - objProfitMonth.objProfit.CostEUR) * objProfitMonth.objProfit.EURExchangeRate

            ' Each record is saved before moving on. A failure stops the loop and returns that
            ' record's message.
            If Not objProfitMonth.SaveToDB() Then
                strErrorMsg = objProfitMonth.ErrorMessage
                MakeProfitMonth = False
                Exit Function
            End If

            rsData.MoveNext()
        Loop

        MakeProfitMonth = True
    End Function


    ''' <summary>
    ''' Returns -1 when no row matches.
    ''' </summary>
    Private Function SubGetOrderProfitMonthID(ByVal lOBLID As Integer, ByVal dtFromDate As Date, ByVal dtToDate As Date) As Integer
        ' 计算月度的利润表ID,没有返回-1
        Dim rsData As ADODB.Recordset
        Dim strSQL As String

        ' The range uses the whole of dtToDate through 23:59:59, the same as the summing query, so
        ' a record dated on the last day is found.
        strSQL = "Select OrderProfitMonthID From SvcOrderProfitMonth Where (OrderBillID=" & lOBLID & ") And ProfitDate>='" & Format(dtFromDate, "yyyy-MM-dd") & "' And ProfitDate<='" & Format(dtToDate, "yyyy-MM-dd 23:59:59") & "'"
        rsData = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Only the first returned row is used when several records of the bill fall in the range.
        If Not rsData.EOF Then
            SubGetOrderProfitMonthID = G_objService.SB_MyVal(rsData.Fields("OrderProfitMonthID").Value)
        Else
            SubGetOrderProfitMonthID = -1
        End If
    End Function

    '生成月度利润表end 
End Class ' Class End
