' Holds one row of the SvcOrderProfit table in memory and moves it to and from the database
' through the service object that SetService assigns. The row carries income and cost per
' currency, tax-inclusive and overhead figures, totals and invoice fields. Each data property
' setter compares the new value with the stored one and calls ChangeObjStatus only on a real
' change; that call moves a Saved object to Update, while a New object stays New. SaveToDB reads
' the status to choose an INSERT from GetInsertSQL, an UPDATE from GetUpdateSQL, or no write at
' all. LoadFromDB fills the fields through LoadDataFromDB and marks the object Saved, CopyFromDB
' turns a loaded row into an unsaved copy, and Delete removes a row after checking that it exists.
' ClearData resets the object and runs from the constructor, after a failed load and after the
' object's own row is deleted.
Option Explicit On

Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' G_objService, which every database method here uses, comes from outside this class and is
''' assigned by SetService.
''' </summary>
Public Class SvcOrderProfit
    Inherits SysBaseCargo  '从货物基类中派生

    ''' <summary>
    ''' This status decides what SaveToDB does; only ChangeObjStatus, SaveToDB, LoadFromDB,
    ''' CopyFromDB, Delete, ClearData and the ObjStatus setter change it.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants '对象状态
    ''' <summary>
    ''' Set by SaveToDB and Delete on each False result they return. A later success does not clear
    ''' it, so read ErrorMessage only right after a False result. LoadFromDB and CopyFromDB never
    ''' write it.
    ''' </summary>
    Private strErrorMsg As String '出错信息

    Public Sub New()
        ' ClearData gives a new object status New, key -1, foreign keys -1 and empty strings in
        ' place of the language's zero and Nothing defaults. LoadFromDB depends on that -1 to
        ' refuse a load when no key is known.
        SetDefaultNew()
    End Sub

    '设置服务程序
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' A disconnected service is refused with False, and any service set earlier stays in
        ' place. A connected service must be set before LoadFromDB, CopyFromDB, SaveToDB or
        ' Delete, because they all reach the database through G_objService.
        If objSvc.DB_IsConnect = False Then
            Return False
        End If

        G_objService = objSvc
        Return True
    End Function

    '对象状态属性(属性)
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal lStatus As SysObjStatusConstants)
            '状态有变化时修改本地对象状态
            If lObjStatus = lStatus Then Exit Property
            ' Assigns the status directly and bypasses ChangeObjStatus. Forcing Saved makes
            ' SaveToDB return True without writing. Forcing Update makes it issue an UPDATE
            ' against the current OrderProfitID. Any status other than New, Update or Saved makes
            ' SaveToDB fail with the status error.
            lObjStatus = lStatus
        End Set
    End Property

    '返回错误信息(属性)
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    Private lOrderProfitID As Int32  '对象主关键字（对外属性）
    ''' <summary>
    ''' Unlike the data properties, this setter does not call ChangeObjStatus. On a New object
    ''' SaveToDB still inserts and then overwrites this key with the value DB_GetInsertID returns.
    ''' On a Saved object nothing is written until some other property changes.
    ''' </summary>
    Public Property OrderProfitID() As Int32
        Get
            Return lOrderProfitID
        End Get
        Set(ByVal lValue As Int32)
            lOrderProfitID = lValue
        End Set
    End Property

    '人民币收入
    Private cIncomeRMB As Decimal
    Public Property IncomeRMB() As Decimal
        Get
            Return cIncomeRMB
        End Get
        Set(ByVal cValue As Decimal)
            ' Every data property below follows this pattern. Assigning the value already held,
            ' for example 100 to a field that is 100, skips ChangeObjStatus, so a Saved object
            ' stays Saved and SaveToDB writes nothing.
            If cIncomeRMB <> cValue Then
                cIncomeRMB = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币成本
    Private cCostRMB As Decimal
    Public Property CostRMB() As Decimal
        Get
            Return cCostRMB
        End Get
        Set(ByVal cValue As Decimal)
            If cCostRMB <> cValue Then
                cCostRMB = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元收入
    Private cIncomeUSD As Decimal
    Public Property IncomeUSD() As Decimal
        Get
            Return cIncomeUSD
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeUSD <> cValue Then
                cIncomeUSD = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元成本
    Private cCostUSD As Decimal
    Public Property CostUSD() As Decimal
        Get
            Return cCostUSD
        End Get
        Set(ByVal cValue As Decimal)
            If cCostUSD <> cValue Then
                cCostUSD = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元汇率
    Private cUSDExchangeRate As Decimal
    Public Property USDExchangeRate() As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(ByVal cValue As Decimal)
            If cUSDExchangeRate <> cValue Then
                cUSDExchangeRate = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '利润分成比率
    Private cProfitShareRate As Decimal
    Public Property ProfitShareRate() As Decimal
        Get
            Return cProfitShareRate
        End Get
        Set(ByVal cValue As Decimal)
            If cProfitShareRate <> cValue Then
                cProfitShareRate = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币收入
    Private cIncomeHKD As Decimal
    Public Property IncomeHKD() As Decimal
        Get
            Return cIncomeHKD
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeHKD <> cValue Then
                cIncomeHKD = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币成本
    Private cCostHKD As Decimal
    Public Property CostHKD() As Decimal
        Get
            Return cCostHKD
        End Get
        Set(ByVal cValue As Decimal)
            If cCostHKD <> cValue Then
                cCostHKD = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币汇率
    Private cHKDExchangeRate As Decimal
    Public Property HKDExchangeRate() As Decimal
        Get
            Return cHKDExchangeRate
        End Get
        Set(ByVal cValue As Decimal)
            If cHKDExchangeRate <> cValue Then
                cHKDExchangeRate = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '合计利润
    Private cTotalProfit As Decimal
    ''' <summary>
    ''' Nothing in this class derives the totals from the per-currency amounts or the exchange
    ''' rates; TotalProfit and the other totals are stored exactly as callers set them.
    ''' </summary>
    Public Property TotalProfit() As Decimal
        Get
            Return cTotalProfit
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalProfit <> cValue Then
                cTotalProfit = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '合计KB金额
    Private cTotalKB As Decimal
    Public Property TotalKB() As Decimal
        Get
            Return cTotalKB
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalKB <> cValue Then
                cTotalKB = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '合计佣金
    Private cTotalComm As Decimal
    Public Property TotalComm() As Decimal
        Get
            Return cTotalComm
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalComm <> cValue Then
                cTotalComm = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元汇率
    Private cEURExchangeRate As Decimal
    Public Property EURExchangeRate() As Decimal
        Get
            Return cEURExchangeRate
        End Get
        Set(ByVal cValue As Decimal)
            If cEURExchangeRate <> cValue Then
                cEURExchangeRate = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元收入
    Private cIncomeEUR As Decimal
    Public Property IncomeEUR() As Decimal
        Get
            Return cIncomeEUR
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeEUR <> cValue Then
                cIncomeEUR = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元成本
    Private cCostEUR As Decimal
    Public Property CostEUR() As Decimal
        Get
            Return cCostEUR
        End Get
        Set(ByVal cValue As Decimal)
            If cCostEUR <> cValue Then
                cCostEUR = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '合计新KB
    Private cTotalNewKB As Decimal
    Public Property TotalNewKB() As Decimal
        Get
            Return cTotalNewKB
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalNewKB <> cValue Then
                cTotalNewKB = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '合计Overhead金额
    Private cTotalOvrAmount As Decimal
    Public Property TotalOvrAmount() As Decimal
        Get
            Return cTotalOvrAmount
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalOvrAmount <> cValue Then
                cTotalOvrAmount = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元汇率
    Private cJPYExchangeRate As Decimal
    Public Property JPYExchangeRate() As Decimal
        Get
            Return cJPYExchangeRate
        End Get
        Set(ByVal cValue As Decimal)
            If cJPYExchangeRate <> cValue Then
                cJPYExchangeRate = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所有客户发票号（,分隔）
    Private strAllHXDCode As String
    ''' <summary>
    ''' GetInsertSQL and GetUpdateSQL pass this text through SB_FormatSQLString and wrap it in
    ''' single quotes; LoadDataFromDB reads it back through SB_MyTrim.
    ''' </summary>
    Public Property AllHXDCode() As String
        Get
            Return strAllHXDCode
        End Get
        Set(ByVal strValue As String)
            ' VB string inequality treats Nothing and an empty string as equal, so assigning
            ' Nothing to a field that holds an empty string counts as no change and leaves the
            ' status alone.
            If strAllHXDCode <> strValue Then
                strAllHXDCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '客户发票编号列表（,分隔）
    Private strAllInvoCode As String
    Public Property AllInvoCode() As String
        Get
            Return strAllInvoCode
        End Get
        Set(ByVal strValue As String)
            If strAllInvoCode <> strValue Then
                strAllInvoCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '所有客户发票日期(最早的)
    Private dtAllInvoDate As Date
    Public Property AllInvoDate() As Date
        Get
            Return dtAllInvoDate
        End Get
        Set(ByVal dtValue As Date)
            ' Date inequality also compares the time of day, so a change to the time alone marks
            ' the object changed. The SQL keeps that time because it writes dates in the
            ' yyyy-MM-dd HH:mm:ss form.
            If dtAllInvoDate <> dtValue Then
                dtAllInvoDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发票打印标记：0未打印，1已打印
    Private lInvoPrintFlag As Int32
    Public Property InvoPrintFlag() As Int32
        Get
            Return lInvoPrintFlag
        End Get
        Set(ByVal lValue As Int32)
            ' The setter accepts any Int32 and does not limit the value to the two flags listed
            ' above.
            If lInvoPrintFlag <> lValue Then
                lInvoPrintFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '相应项目的合计不含税利润
    Private cTotalPftNoTax As Decimal
    Public Property TotalPftNoTax() As Decimal
        Get
            Return cTotalPftNoTax
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalPftNoTax <> cValue Then
                cTotalPftNoTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '相应项目的合计含税利润
    Private cTotalPftTax As Decimal
    Public Property TotalPftTax() As Decimal
        Get
            Return cTotalPftTax
        End Get
        Set(ByVal cValue As Decimal)
            If cTotalPftTax <> cValue Then
                cTotalPftTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币含税收入
    Private cIncomeRMBTax As Decimal
    Public Property IncomeRMBTax() As Decimal
        Get
            Return cIncomeRMBTax
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeRMBTax <> cValue Then
                cIncomeRMBTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币含税成本
    Private cCostRMBTax As Decimal
    Public Property CostRMBTax() As Decimal
        Get
            Return cCostRMBTax
        End Get
        Set(ByVal cValue As Decimal)
            If cCostRMBTax <> cValue Then
                cCostRMBTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元含税收入
    Private cIncomeUSDTax As Decimal
    Public Property IncomeUSDTax() As Decimal
        Get
            Return cIncomeUSDTax
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeUSDTax <> cValue Then
                cIncomeUSDTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元含税成本
    Private cCostUSDTax As Decimal
    Public Property CostUSDTax() As Decimal
        Get
            Return cCostUSDTax
        End Get
        Set(ByVal cValue As Decimal)
            If cCostUSDTax <> cValue Then
                cCostUSDTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币已承担费用
    Private cIncomeRMBAccOver As Decimal
    ''' <summary>
    ''' The AccOver and UnAccOver amounts for each currency are independent stored fields; the class
    ''' neither adds them together nor checks them against any total.
    ''' </summary>
    Public Property IncomeRMBAccOver() As Decimal
        Get
            Return cIncomeRMBAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeRMBAccOver <> cValue Then
                cIncomeRMBAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币允许报销费用
    Private cCostRMBAccOver As Decimal
    Public Property CostRMBAccOver() As Decimal
        Get
            Return cCostRMBAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostRMBAccOver <> cValue Then
                cCostRMBAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元已承担费用
    Private cIncomeUSDAccOver As Decimal
    Public Property IncomeUSDAccOver() As Decimal
        Get
            Return cIncomeUSDAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeUSDAccOver <> cValue Then
                cIncomeUSDAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元允许报销费用
    Private cCostUSDAccOver As Decimal
    Public Property CostUSDAccOver() As Decimal
        Get
            Return cCostUSDAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostUSDAccOver <> cValue Then
                cCostUSDAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币待承担费用
    Private cIncomeRMBUnAccOver As Decimal
    Public Property IncomeRMBUnAccOver() As Decimal
        Get
            Return cIncomeRMBUnAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeRMBUnAccOver <> cValue Then
                cIncomeRMBUnAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '人民币不允许报销费用
    Private cCostRMBUnAccOver As Decimal
    Public Property CostRMBUnAccOver() As Decimal
        Get
            Return cCostRMBUnAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostRMBUnAccOver <> cValue Then
                cCostRMBUnAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元待承担费用
    Private cIncomeUSDUnAccOver As Decimal
    Public Property IncomeUSDUnAccOver() As Decimal
        Get
            Return cIncomeUSDUnAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeUSDUnAccOver <> cValue Then
                cIncomeUSDUnAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '美元不允许报销费用
    Private cCostUSDUnAccOver As Decimal
    Public Property CostUSDUnAccOver() As Decimal
        Get
            Return cCostUSDUnAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostUSDUnAccOver <> cValue Then
                cCostUSDUnAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已承担运费
    Private cFee_YF As Decimal
    ''' <summary>
    ''' The Fee_ fields are stored separately like the rest, and no method here sums them.
    ''' </summary>
    Public Property Fee_YF() As Decimal
        Get
            Return cFee_YF
        End Get
        Set(ByVal cValue As Decimal)
            If cFee_YF <> cValue Then
                cFee_YF = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已承担CCF
    Private cFee_CCF As Decimal
    Public Property Fee_CCF() As Decimal
        Get
            Return cFee_CCF
        End Get
        Set(ByVal cValue As Decimal)
            If cFee_CCF <> cValue Then
                cFee_CCF = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已承担的报关费用
    Private cFee_JKF As Decimal
    Public Property Fee_JKF() As Decimal
        Get
            Return cFee_JKF
        End Get
        Set(ByVal cValue As Decimal)
            If cFee_JKF <> cValue Then
                cFee_JKF = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '已承担的其它费用
    Private cFee_Others As Decimal
    Public Property Fee_Others() As Decimal
        Get
            Return cFee_Others
        End Get
        Set(ByVal cValue As Decimal)
            If cFee_Others <> cValue Then
                cFee_Others = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '分单数量
    Private lHBLCount As Int32
    Public Property HBLCount() As Int32
        Get
            Return lHBLCount
        End Get
        Set(ByVal lValue As Int32)
            If lHBLCount <> lValue Then
                lHBLCount = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '主单对象主关键字
    Private lOrderBillID As Int32
    ''' <summary>
    ''' ClearData sets this field and HBillID to -1 rather than 0. A new or cleared object therefore
    ''' writes -1 into the INSERT unless the caller assigns a real key first.
    ''' </summary>
    Public Property OrderBillID() As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal lValue As Int32)
            If lOrderBillID <> lValue Then
                lOrderBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '对应HBill对象主关键字
    Private lHBillID As Int32
    Public Property HBillID() As Int32
        Get
            Return lHBillID
        End Get
        Set(ByVal lValue As Int32)
            If lHBillID <> lValue Then
                lHBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '开票日期
    Private dtIssuedDate As Date
    ''' <summary>
    ''' Like AllInvoDate, this field gets the ClearData default date and is written as quoted text.
    ''' These two are the only Date fields in the class.
    ''' </summary>
    Public Property IssuedDate() As Date
        Get
            Return dtIssuedDate
        End Get
        Set(ByVal dtValue As Date)
            If dtIssuedDate <> dtValue Then
                dtIssuedDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币含税收入
    Private cIncomeHKDTax As Decimal
    ''' <summary>
    ''' Tax-inclusive figures sit beside the plain ones with no link between them; changing
    ''' IncomeHKD does not update IncomeHKDTax.
    ''' </summary>
    Public Property IncomeHKDTax() As Decimal
        Get
            Return cIncomeHKDTax
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeHKDTax <> cValue Then
                cIncomeHKDTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币含税成本
    Private cCostHKDTax As Decimal
    Public Property CostHKDTax() As Decimal
        Get
            Return cCostHKDTax
        End Get
        Set(ByVal cValue As Decimal)
            If cCostHKDTax <> cValue Then
                cCostHKDTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元含税收入
    Private cIncomeEURTax As Decimal
    Public Property IncomeEURTax() As Decimal
        Get
            Return cIncomeEURTax
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeEURTax <> cValue Then
                cIncomeEURTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元含税成本
    Private cCostEURTax As Decimal
    Public Property CostEURTax() As Decimal
        Get
            Return cCostEURTax
        End Get
        Set(ByVal cValue As Decimal)
            If cCostEURTax <> cValue Then
                cCostEURTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元收入
    Private cIncomeJPY As Decimal
    Public Property IncomeJPY() As Decimal
        Get
            Return cIncomeJPY
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeJPY <> cValue Then
                cIncomeJPY = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元含税收入
    Private cIncomeJPYTax As Decimal
    Public Property IncomeJPYTax() As Decimal
        Get
            Return cIncomeJPYTax
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeJPYTax <> cValue Then
                cIncomeJPYTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元成本
    Private cCostJPY As Decimal
    Public Property CostJPY() As Decimal
        Get
            Return cCostJPY
        End Get
        Set(ByVal cValue As Decimal)
            If cCostJPY <> cValue Then
                cCostJPY = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元含税成本
    Private cCostJPYTax As Decimal
    Public Property CostJPYTax() As Decimal
        Get
            Return cCostJPYTax
        End Get
        Set(ByVal cValue As Decimal)
            If cCostJPYTax <> cValue Then
                cCostJPYTax = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币已承担费用
    Private cIncomeHKDAccOver As Decimal
    Public Property IncomeHKDAccOver() As Decimal
        Get
            Return cIncomeHKDAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeHKDAccOver <> cValue Then
                cIncomeHKDAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '港币允许报销费用
    Private cCostHKDAccOver As Decimal
    Public Property CostHKDAccOver() As Decimal
        Get
            Return cCostHKDAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostHKDAccOver <> cValue Then
                cCostHKDAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元已承担费用
    Private cIncomeEURAccOver As Decimal
    Public Property IncomeEURAccOver() As Decimal
        Get
            Return cIncomeEURAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeEURAccOver <> cValue Then
                cIncomeEURAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '欧元允许报销费用
    Private cCostEURAccOver As Decimal
    Public Property CostEURAccOver() As Decimal
        Get
            Return cCostEURAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostEURAccOver <> cValue Then
                cCostEURAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元已承担费用
    Private cIncomeJPYAccOver As Decimal
    Public Property IncomeJPYAccOver() As Decimal
        Get
            Return cIncomeJPYAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cIncomeJPYAccOver <> cValue Then
                cIncomeJPYAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '日元允许报销费用
    Private cCostJPYAccOver As Decimal
    Public Property CostJPYAccOver() As Decimal
        Get
            Return cCostJPYAccOver
        End Get
        Set(ByVal cValue As Decimal)
            If cCostJPYAccOver <> cValue Then
                ' This is the last column in every SQL list. A new field added after it must also
                ' be appended in GetUpdateSQL, in both lists of GetInsertSQL and in
                ' LoadDataFromDB, and it must be reset in ClearData.
                cCostJPYAccOver = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    '从类别数据库调入数据,并初始化对象参数
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' With no argument the object's own key is used. A new or cleared object holds -1, so the
        ' next check returns False without querying. Key 0 passes both checks and is queried.
        If lKey < 0 Then lKey = lOrderProfitID
        If lKey < 0 Then Return False

        ' LoadDataFromDB writes the backing fields directly, so a successful load does not
        ' call ChangeObjStatus; it sets the status to Saved so later edits are written with
        ' an UPDATE.
        If LoadDataFromDB(lKey) = True Then
            ' The key is stored only after the row has been read, so a failed load never leaves
            ' the object pointing at a row it could not read.
            lOrderProfitID = lKey
            lObjStatus = SysObjStatusConstants.sysObjStatusSaved
            Return True
        Else
            ' This path covers both a missing row and an exception that LoadDataFromDB caught. It
            ' wipes every field and resets the key to -1 and the status to New, discarding any
            ' unsaved edits. ErrorMessage is left as it was.
            Call ClearData()
            Return False
        End If
    End Function

    '从类别数据库调入数据,不改变对象状态
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        ' Same key fallback as LoadFromDB: without an argument the object's own key is used, and
        ' -1 from a new or cleared object fails at once.
        If lKey < 0 Then lKey = lOrderProfitID
        If lKey < 0 Then Return False

        '如果关键字相同且当前对象状态为保存状态时不加载
        If lKey = lOrderProfitID And lObjStatus = SysObjStatusConstants.sysObjStatusSaved Then
            ' The object already holds the Saved image of this row, so no query is needed.
            ' Example: after LoadFromDB(42), CopyFromDB(42) only sets the key to -1 and the status
            ' to New. An object in Update status with the same key does not take this path; it is
            ' reloaded and loses its edits.
            lOrderProfitID = -1
            lObjStatus = SysObjStatusConstants.sysObjStatusNew
            Return True
        End If

        ' LoadFromDB sets the key and the Saved status, and the next two lines override both, so
        ' the next SaveToDB inserts a new row holding the copied values. A failed load has already
        ' cleared this object, so a failed copy leaves blank fields, not the earlier data.
        If LoadFromDB(lKey) = True Then
            lOrderProfitID = -1
            lObjStatus = SysObjStatusConstants.sysObjStatusNew
            Return True
        End If
        Return False
    End Function

    '保存类数据到当前库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String = String.Empty

        Try
            ' New inserts a row and Update rewrites the row at OrderProfitID. Saved returns True
            ' with no database call. Any other status fails.
            Select Case lObjStatus
                Case SysObjStatusConstants.sysObjStatusNew
                    '保存数据
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID receives the INSERT statement, and its result becomes the
                    ' key. A result of 0 or below counts as failure; the key then holds that
                    ' result and the status stays New, so a retry inserts again.
                    lOrderProfitID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderProfitID <= 0 Then
                        strErrorMsg = "新增数据错误!"
                        Return False
                    End If

                    ' Switching to Saved stops a second SaveToDB from inserting a duplicate row;
                    ' later property changes move the object to Update.
                    lObjStatus = SysObjStatusConstants.sysObjStatusSaved
                    Return True
                Case SysObjStatusConstants.sysObjStatusUpdate
                    '修改数据
                    strSQL = GetUpdateSQL()
                    ' The WHERE clause uses the current OrderProfitID, so the object must hold the
                    ' key of an existing row, as it does after LoadFromDB or a successful insert.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                        strErrorMsg = "更新数据错误!"
                        Return False
                    End If
                    ' The status returns to Saved, so a repeated SaveToDB with no edits in between
                    ' makes no database call.
                    lObjStatus = SysObjStatusConstants.sysObjStatusSaved
                    Return True
                Case SysObjStatusConstants.sysObjStatusSaved
                    Return True
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    Return False
            End Select
        Catch ex As Exception
            ' Any exception, while building the SQL or from the service, becomes the error message
            ' and a False result. The status stays as it was, so the same save can be retried.
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '从数据库中删除一条记录，输入数据库中对象主关键字
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        Dim strSQL As String = String.Empty

        '如果没有unID，取自身的unID
        If lKey < 0 Then
            lKey = lOrderProfitID
        End If


        If lKey < 0 Then
            strErrorMsg = "请输入删除编号!"
            Return False
        End If

        '装入对象数据
        Dim objChk As New SvcOrderProfit
        objChk.SetService(G_objService)
        ' The check loads the row into a separate instance, so deleting some other row by key does
        ' not overwrite this object's fields or status. A key with no matching row fails before
        ' any DELETE is sent.
        If objChk.LoadFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Return False
        End If

        ' The key is an Int32, so the appended text holds only digits and an optional minus sign.
        strSQL = "Delete From SvcOrderProfit Where OrderProfitID= " & lKey

        Try
            '删除到数据
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = False Then
                strErrorMsg = "删除数据错误!"
                Return False
            End If

            ' ClearData also sets the key to -1 and the status to New, so saving this object
            ' afterwards inserts a fresh row and leaves the deleted one alone. This clearing
            ' happens only when the object's own row was deleted.
            If lKey = lOrderProfitID Then
                lObjStatus = SysObjStatusConstants.sysObjStatusNew
                Call ClearData()
            End If

            Return True
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '从数据库中读取相关数据,并保存到对象中
    Private Function LoadDataFromDB(ByVal lKey As Int32) As Boolean
        Try

            ' Selects every column of the row with the given key. The key is an Int32, so the
            ' appended text holds only digits and a sign.
            Dim tbTmp As DataTable = G_objService.DB_ExecSelectSQLTable("Select * From SvcOrderProfit Where OrderProfitID= " & lKey, False)

            ' No table or no rows means the key does not exist, and LoadFromDB then clears the
            ' object. If several rows match, only the first is read.
            If tbTmp Is Nothing Then Return False
            If tbTmp.Rows.Count = 0 Then Return False

            ' Each column is looked up by name, so a column missing from the result raises an
            ' exception, which the Catch turns into a failed load. Numeric columns pass through
            ' SB_MyVal, text through SB_MyTrim and dates through DB_MyDate.
            Me.cIncomeRMB = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeRMB"))
            Me.cCostRMB = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostRMB"))
            Me.cIncomeUSD = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeUSD"))
            Me.cCostUSD = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostUSD"))
            Me.cUSDExchangeRate = G_objService.SB_MyVal(tbTmp.Rows(0).Item("USDExchangeRate"))
            Me.cProfitShareRate = G_objService.SB_MyVal(tbTmp.Rows(0).Item("ProfitShareRate"))
            Me.cIncomeHKD = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeHKD"))
            Me.cCostHKD = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostHKD"))
            Me.cHKDExchangeRate = G_objService.SB_MyVal(tbTmp.Rows(0).Item("HKDExchangeRate"))
            Me.cTotalProfit = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalProfit"))
            Me.cTotalKB = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalKB"))
            Me.cTotalComm = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalComm"))
            Me.cEURExchangeRate = G_objService.SB_MyVal(tbTmp.Rows(0).Item("EURExchangeRate"))
            Me.cIncomeEUR = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeEUR"))
            Me.cCostEUR = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostEUR"))
            Me.cTotalNewKB = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalNewKB"))
            Me.cTotalOvrAmount = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalOvrAmount"))
            Me.cJPYExchangeRate = G_objService.SB_MyVal(tbTmp.Rows(0).Item("JPYExchangeRate"))
            Me.strAllHXDCode = G_objService.SB_MyTrim(tbTmp.Rows(0).Item("AllHXDCode"))
            Me.strAllInvoCode = G_objService.SB_MyTrim(tbTmp.Rows(0).Item("AllInvoCode"))
            Me.dtAllInvoDate = G_objService.DB_MyDate(tbTmp.Rows(0).Item("AllInvoDate"))
            ' CInt converts the numeric result to Int32, rounding any fraction. A value outside
            ' the Int32 range throws, and the Catch below turns that into a False return.
            Me.lInvoPrintFlag = CInt(G_objService.SB_MyVal(tbTmp.Rows(0).Item("InvoPrintFlag")))
            Me.cTotalPftNoTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalPftNoTax"))
            Me.cTotalPftTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("TotalPftTax"))
            Me.cIncomeRMBTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeRMBTax"))
            Me.cCostRMBTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostRMBTax"))
            Me.cIncomeUSDTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeUSDTax"))
            Me.cCostUSDTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostUSDTax"))
            Me.cIncomeRMBAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeRMBAccOver"))
            Me.cCostRMBAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostRMBAccOver"))
            Me.cIncomeUSDAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeUSDAccOver"))
            Me.cCostUSDAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostUSDAccOver"))
            Me.cIncomeRMBUnAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeRMBUnAccOver"))
            Me.cCostRMBUnAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostRMBUnAccOver"))
            Me.cIncomeUSDUnAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeUSDUnAccOver"))
            Me.cCostUSDUnAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostUSDUnAccOver"))
            Me.cFee_YF = G_objService.SB_MyVal(tbTmp.Rows(0).Item("Fee_YF"))
            Me.cFee_CCF = G_objService.SB_MyVal(tbTmp.Rows(0).Item("Fee_CCF"))
            Me.cFee_JKF = G_objService.SB_MyVal(tbTmp.Rows(0).Item("Fee_JKF"))
            Me.cFee_Others = G_objService.SB_MyVal(tbTmp.Rows(0).Item("Fee_Others"))
            Me.lHBLCount = CInt(G_objService.SB_MyVal(tbTmp.Rows(0).Item("HBLCount")))
            ' The foreign keys use the same CInt conversion, so a -1 written from the ClearData
            ' defaults comes back as -1.
            Me.lOrderBillID = CInt(G_objService.SB_MyVal(tbTmp.Rows(0).Item("OrderBillID")))
            Me.lHBillID = CInt(G_objService.SB_MyVal(tbTmp.Rows(0).Item("HBillID")))
            Me.dtIssuedDate = G_objService.DB_MyDate(tbTmp.Rows(0).Item("IssuedDate"))
            Me.cIncomeHKDTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeHKDTax"))
            Me.cCostHKDTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostHKDTax"))
            Me.cIncomeEURTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeEURTax"))
            Me.cCostEURTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostEURTax"))
            Me.cIncomeJPY = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeJPY"))
            Me.cIncomeJPYTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeJPYTax"))
            Me.cCostJPY = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostJPY"))
            Me.cCostJPYTax = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostJPYTax"))
            Me.cIncomeHKDAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeHKDAccOver"))
            Me.cCostHKDAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostHKDAccOver"))
            Me.cIncomeEURAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeEURAccOver"))
            Me.cCostEURAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostEURAccOver"))
            Me.cIncomeJPYAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("IncomeJPYAccOver"))
            Me.cCostJPYAccOver = G_objService.SB_MyVal(tbTmp.Rows(0).Item("CostJPYAccOver"))

            ' Fields are overwritten in place. If an exception stops the read midway, the earlier
            ' fields already hold the new row's values, but LoadFromDB then clears the whole
            ' object.
            Return True
        Catch ex As Exception
            ' The failure reason goes to the service's debug output, not to ErrorMessage.
            G_objService.Sys_WriteDebug("SvcOrderProfit.LoadDataFromDB", ex.Message)
            Return False
        End Try
    End Function

    '取更新SQL语句
    Public Function GetUpdateSQL() As String
        ' The UPDATE rewrites every column from the current fields, including unchanged ones, so
        ' afterwards the row matches this object exactly. A new field needs a matching entry here,
        ' in both lists of GetInsertSQL, in LoadDataFromDB and in ClearData.
        Dim strSQL As String = "Update SvcOrderProfit Set "
        strSQL += "IncomeRMB =" & cIncomeRMB & ","
        strSQL += "CostRMB =" & cCostRMB & ","
        strSQL += "IncomeUSD =" & cIncomeUSD & ","
        strSQL += "CostUSD =" & cCostUSD & ","
        strSQL += "USDExchangeRate =" & cUSDExchangeRate & ","
        strSQL += "ProfitShareRate =" & cProfitShareRate & ","
        strSQL += "IncomeHKD =" & cIncomeHKD & ","
        strSQL += "CostHKD =" & cCostHKD & ","
        strSQL += "HKDExchangeRate =" & cHKDExchangeRate & ","
        strSQL += "TotalProfit =" & cTotalProfit & ","
        strSQL += "TotalKB =" & cTotalKB & ","
        strSQL += "TotalComm =" & cTotalComm & ","
        strSQL += "EURExchangeRate =" & cEURExchangeRate & ","
        strSQL += "IncomeEUR =" & cIncomeEUR & ","
        strSQL += "CostEUR =" & cCostEUR & ","
        strSQL += "TotalNewKB =" & cTotalNewKB & ","
        strSQL += "TotalOvrAmount =" & cTotalOvrAmount & ","
        strSQL += "JPYExchangeRate =" & cJPYExchangeRate & ","
        ' Text fields go through SB_FormatSQLString and are then wrapped in single quotes; numeric
        ' fields are appended unquoted.
        strSQL += "AllHXDCode ='" & G_objService.SB_FormatSQLString(strAllHXDCode) & "',"
        strSQL += "AllInvoCode ='" & G_objService.SB_FormatSQLString(strAllInvoCode) & "',"
        ' Dates are written as quoted text in yyyy-MM-dd HH:mm:ss form, so the time of day is
        ' kept.
        strSQL += "AllInvoDate ='" & Format(dtAllInvoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "InvoPrintFlag =" & lInvoPrintFlag & ","
        strSQL += "TotalPftNoTax =" & cTotalPftNoTax & ","
        strSQL += "TotalPftTax =" & cTotalPftTax & ","
        strSQL += "IncomeRMBTax =" & cIncomeRMBTax & ","
        strSQL += "CostRMBTax =" & cCostRMBTax & ","
        strSQL += "IncomeUSDTax =" & cIncomeUSDTax & ","
        strSQL += "CostUSDTax =" & cCostUSDTax & ","
        strSQL += "IncomeRMBAccOver =" & cIncomeRMBAccOver & ","
        strSQL += "CostRMBAccOver =" & cCostRMBAccOver & ","
        strSQL += "IncomeUSDAccOver =" & cIncomeUSDAccOver & ","
        strSQL += "CostUSDAccOver =" & cCostUSDAccOver & ","
        strSQL += "IncomeRMBUnAccOver =" & cIncomeRMBUnAccOver & ","
        strSQL += "CostRMBUnAccOver =" & cCostRMBUnAccOver & ","
        strSQL += "IncomeUSDUnAccOver =" & cIncomeUSDUnAccOver & ","
        strSQL += "CostUSDUnAccOver =" & cCostUSDUnAccOver & ","
        strSQL += "Fee_YF =" & cFee_YF & ","
        strSQL += "Fee_CCF =" & cFee_CCF & ","
        strSQL += "Fee_JKF =" & cFee_JKF & ","
        strSQL += "Fee_Others =" & cFee_Others & ","
        strSQL += "HBLCount =" & lHBLCount & ","
        strSQL += "OrderBillID =" & lOrderBillID & ","
        strSQL += "HBillID =" & lHBillID & ","
        strSQL += "IssuedDate ='" & Format(dtIssuedDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += "IncomeHKDTax =" & cIncomeHKDTax & ","
        strSQL += "CostHKDTax =" & cCostHKDTax & ","
        strSQL += "IncomeEURTax =" & cIncomeEURTax & ","
        strSQL += "CostEURTax =" & cCostEURTax & ","
        strSQL += "IncomeJPY =" & cIncomeJPY & ","
        strSQL += "IncomeJPYTax =" & cIncomeJPYTax & ","
        strSQL += "CostJPY =" & cCostJPY & ","
        strSQL += "CostJPYTax =" & cCostJPYTax & ","
        strSQL += "IncomeHKDAccOver =" & cIncomeHKDAccOver & ","
        strSQL += "CostHKDAccOver =" & cCostHKDAccOver & ","
        strSQL += "IncomeEURAccOver =" & cIncomeEURAccOver & ","
        strSQL += "CostEURAccOver =" & cCostEURAccOver & ","
        strSQL += "IncomeJPYAccOver =" & cIncomeJPYAccOver & ","
        ' The last assignment has no trailing comma and the WHERE text starts with a space. A
        ' column appended after this one needs a comma added here.
        strSQL += "CostJPYAccOver =" & cCostJPYAccOver & ""
        ' The row is targeted by the current key. A new or cleared object holds -1 here, which is
        ' why SaveToDB sends this statement only in Update status.
        strSQL += " Where OrderProfitID =" & lOrderProfitID

        Return strSQL
    End Function

    '取插入SQL语句
    Public Function GetInsertSQL() As String
        ' OrderProfitID is not in the column list; SaveToDB takes the new key from the value
        ' DB_GetInsertID returns.
        Dim strSQL As String = "Insert Into SvcOrderProfit ("
        strSQL += "IncomeRMB,"
        strSQL += "CostRMB,"
        strSQL += "IncomeUSD,"
        strSQL += "CostUSD,"
        strSQL += "USDExchangeRate,"
        strSQL += "ProfitShareRate,"
        strSQL += "IncomeHKD,"
        strSQL += "CostHKD,"
        strSQL += "HKDExchangeRate,"
        strSQL += "TotalProfit,"
        strSQL += "TotalKB,"
        strSQL += "TotalComm,"
        strSQL += "EURExchangeRate,"
        strSQL += "IncomeEUR,"
        strSQL += "CostEUR,"
        strSQL += "TotalNewKB,"
        strSQL += "TotalOvrAmount,"
        strSQL += "JPYExchangeRate,"
        strSQL += "AllHXDCode,"
        strSQL += "AllInvoCode,"
        strSQL += "AllInvoDate,"
        strSQL += "InvoPrintFlag,"
        strSQL += "TotalPftNoTax,"
        strSQL += "TotalPftTax,"
        strSQL += "IncomeRMBTax,"
        strSQL += "CostRMBTax,"
        strSQL += "IncomeUSDTax,"
        strSQL += "CostUSDTax,"
        strSQL += "IncomeRMBAccOver,"
        strSQL += "CostRMBAccOver,"
        strSQL += "IncomeUSDAccOver,"
        strSQL += "CostUSDAccOver,"
        strSQL += "IncomeRMBUnAccOver,"
        strSQL += "CostRMBUnAccOver,"
        strSQL += "IncomeUSDUnAccOver,"
        strSQL += "CostUSDUnAccOver,"
        strSQL += "Fee_YF,"
        strSQL += "Fee_CCF,"
        strSQL += "Fee_JKF,"
        strSQL += "Fee_Others,"
        strSQL += "HBLCount,"
        strSQL += "OrderBillID,"
        strSQL += "HBillID,"
        strSQL += "IssuedDate,"
        strSQL += "IncomeHKDTax,"
        strSQL += "CostHKDTax,"
        strSQL += "IncomeEURTax,"
        strSQL += "CostEURTax,"
        strSQL += "IncomeJPY,"
        strSQL += "IncomeJPYTax,"
        strSQL += "CostJPY,"
        strSQL += "CostJPYTax,"
        strSQL += "IncomeHKDAccOver,"
        strSQL += "CostHKDAccOver,"
        strSQL += "IncomeEURAccOver,"
        strSQL += "CostEURAccOver,"
        strSQL += "IncomeJPYAccOver,"
        strSQL += "CostJPYAccOver"
        ' The values below are matched to the column names above by position, not by name, so both
        ' lists must keep exactly the same order.
        strSQL += ") Values("
        strSQL += cIncomeRMB & ","
        strSQL += cCostRMB & ","
        strSQL += cIncomeUSD & ","
        strSQL += cCostUSD & ","
        strSQL += cUSDExchangeRate & ","
        strSQL += cProfitShareRate & ","
        strSQL += cIncomeHKD & ","
        strSQL += cCostHKD & ","
        strSQL += cHKDExchangeRate & ","
        strSQL += cTotalProfit & ","
        strSQL += cTotalKB & ","
        strSQL += cTotalComm & ","
        strSQL += cEURExchangeRate & ","
        strSQL += cIncomeEUR & ","
        strSQL += cCostEUR & ","
        strSQL += cTotalNewKB & ","
        strSQL += cTotalOvrAmount & ","
        strSQL += cJPYExchangeRate & ","
        ' Text and date values are quoted here as in GetUpdateSQL, and numbers are appended bare.
        strSQL += "'" & G_objService.SB_FormatSQLString(strAllHXDCode) & "',"
        strSQL += "'" & G_objService.SB_FormatSQLString(strAllInvoCode) & "',"
        strSQL += "'" & Format(dtAllInvoDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += lInvoPrintFlag & ","
        strSQL += cTotalPftNoTax & ","
        strSQL += cTotalPftTax & ","
        strSQL += cIncomeRMBTax & ","
        strSQL += cCostRMBTax & ","
        strSQL += cIncomeUSDTax & ","
        strSQL += cCostUSDTax & ","
        strSQL += cIncomeRMBAccOver & ","
        strSQL += cCostRMBAccOver & ","
        strSQL += cIncomeUSDAccOver & ","
        strSQL += cCostUSDAccOver & ","
        strSQL += cIncomeRMBUnAccOver & ","
        strSQL += cCostRMBUnAccOver & ","
        strSQL += cIncomeUSDUnAccOver & ","
        strSQL += cCostUSDUnAccOver & ","
        strSQL += cFee_YF & ","
        strSQL += cFee_CCF & ","
        strSQL += cFee_JKF & ","
        strSQL += cFee_Others & ","
        strSQL += lHBLCount & ","
        strSQL += lOrderBillID & ","
        strSQL += lHBillID & ","
        strSQL += "'" & Format(dtIssuedDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL += cIncomeHKDTax & ","
        strSQL += cCostHKDTax & ","
        strSQL += cIncomeEURTax & ","
        strSQL += cCostEURTax & ","
        strSQL += cIncomeJPY & ","
        strSQL += cIncomeJPYTax & ","
        strSQL += cCostJPY & ","
        strSQL += cCostJPYTax & ","
        strSQL += cIncomeHKDAccOver & ","
        strSQL += cCostHKDAccOver & ","
        strSQL += cIncomeEURAccOver & ","
        strSQL += cCostEURAccOver & ","
        strSQL += cIncomeJPYAccOver & ","
        strSQL += cCostJPYAccOver & ""
        ' The final value has no trailing comma before the closing parenthesis, so a value
        ' appended after it needs a comma added to the line above.
        strSQL += ")"

        Return strSQL
    End Function

    '清除对象数据，每次调用都必须首先调用该函数，然后给对象赋值
    '如果 bCopy 为true，表示是将属性对象的外键拷贝给对象（如从用户对象中拷贝到客户经理对象中）
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' With the status New and the key -1, the next SaveToDB inserts a new row even if the
        ' object had been loaded from one. The constructor, a failed LoadFromDB and Delete of the
        ' object's own row all rely on this.
        lObjStatus = SysObjStatusConstants.sysObjStatusNew '对象状态
        lOrderProfitID = -1 '对象关键字清除

        cIncomeRMB = 0   '人民币收入
        cCostRMB = 0   '人民币成本
        cIncomeUSD = 0   '美元收入
        cCostUSD = 0   '美元成本
        cUSDExchangeRate = 0   '美元汇率
        cProfitShareRate = 0   '利润分成比率
        cIncomeHKD = 0   '港币收入
        cCostHKD = 0   '港币成本
        cHKDExchangeRate = 0   '港币汇率
        cTotalProfit = 0   '合计利润
        cTotalKB = 0   '合计KB金额
        cTotalComm = 0   '合计佣金
        cEURExchangeRate = 0   '欧元汇率
        cIncomeEUR = 0   '欧元收入
        cCostEUR = 0   '欧元成本
        cTotalNewKB = 0   '合计新KB
        cTotalOvrAmount = 0   '合计Overhead金额
        cJPYExchangeRate = 0   '日元汇率
        strAllHXDCode = ""   '所有客户发票号（,分隔）
        strAllInvoCode = ""   '客户发票编号列表（,分隔）
        ' The string is converted to a Date when assigned, and GetInsertSQL writes that default
        ' when no date has been set.
        dtAllInvoDate = "1900-01-01"   '所有客户发票日期(最早的)
        lInvoPrintFlag = 0   '发票打印标记：0未打印，1已打印
        cTotalPftNoTax = 0   '相应项目的合计不含税利润
        cTotalPftTax = 0   '相应项目的合计含税利润
        cIncomeRMBTax = 0   '人民币含税收入
        cCostRMBTax = 0   '人民币含税成本
        cIncomeUSDTax = 0   '美元含税收入
        cCostUSDTax = 0   '美元含税成本
        cIncomeRMBAccOver = 0   '人民币已承担费用
        cCostRMBAccOver = 0   '人民币允许报销费用
        cIncomeUSDAccOver = 0   '美元已承担费用
        cCostUSDAccOver = 0   '美元允许报销费用
        cIncomeRMBUnAccOver = 0   '人民币待承担费用
        cCostRMBUnAccOver = 0   '人民币不允许报销费用
        cIncomeUSDUnAccOver = 0   '美元待承担费用
        cCostUSDUnAccOver = 0   '美元不允许报销费用
        cFee_YF = 0   '已承担运费
        cFee_CCF = 0   '已承担CCF
        cFee_JKF = 0   '已承担的报关费用
        cFee_Others = 0   '已承担的其它费用
        lHBLCount = 0   '分单数量
        ' The foreign keys reset to -1, while counts, flags and amounts reset to 0.
        lOrderBillID = -1   '主单对象主关键字
        lHBillID = -1   '对应HBill对象主关键字
        dtIssuedDate = "1900-01-01"   '开票日期
        cIncomeHKDTax = 0   '港币含税收入
        cCostHKDTax = 0   '港币含税成本
        cIncomeEURTax = 0   '欧元含税收入
        cCostEURTax = 0   '欧元含税成本
        cIncomeJPY = 0   '日元收入
        cIncomeJPYTax = 0   '日元含税收入
        cCostJPY = 0   '日元成本
        cCostJPYTax = 0   '日元含税成本
        cIncomeHKDAccOver = 0   '港币已承担费用
        cCostHKDAccOver = 0   '港币允许报销费用
        cIncomeEURAccOver = 0   '欧元已承担费用
        cCostEURAccOver = 0   '欧元允许报销费用
        cIncomeJPYAccOver = 0   '日元已承担费用
        cCostJPYAccOver = 0   '日元允许报销费用

    End Sub

    '构造时初始化对象变量
    Private Sub SetDefaultNew()
        ' This is the only work the constructor does, so the field values above are the starting
        ' state of every new instance.
        Call ClearData()
    End Sub

    '对象状态变化时调整对象状态
    '说明：如果外部模块修改了对象属性则应该调用本函数使对象状态适时变化
    Private Sub ChangeObjStatus()

        ' Only Saved changes, to Update. New stays New so the object is still inserted, Update
        ' stays Update, and Deleted is left alone so SaveToDB keeps refusing it. Example:
        ' LoadFromDB gives Saved, setting CostRMB to 50 gives Update, and SaveToDB sends an UPDATE
        ' and returns the object to Saved.
        Select Case lObjStatus
            Case SysObjStatusConstants.sysObjStatusNew

            Case SysObjStatusConstants.sysObjStatusSaved
                lObjStatus = SysObjStatusConstants.sysObjStatusUpdate
            Case SysObjStatusConstants.sysObjStatusUpdate

            Case SysObjStatusConstants.sysObjStatusDeleted
        End Select

    End Sub

End Class
