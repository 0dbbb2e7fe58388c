' Keeps one B2C express order row of table B2CExpress in memory and moves it to and from the
' database through G_objService, which SetService sets. Property setters mark a loaded object
' Object_Changed. SaveToDB then inserts a New_Obj, updates a changed object or writes nothing for
' Object_In_DB, and LoadFromDB, CopyFromDB, Delete and ClearData set the status those branches
' depend on. A second group of methods works on orders by ID through SQL rather than through
' loaded fields: it combines orders into an outbound plan with merged items, adds or removes
' orders from such a plan, makes and cancels the outbound document, assigns a stock code, prices
' items and recomputes totals. Several of these write columns straight to the table, so an
' instance loaded before them still holds the old values and writes them back if it is later saved
' with changes.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst
Imports SysConst = CalvoBex.SysConst
Imports Fennoza.AWWMSMain

''' <summary>
''' Each persisted field below has a column of the same name in B2CExpress. It is read in
''' LoadDataFromDB, written by both GetUpdateSQL and GetInsertSQL, and reset in ClearData, so a new
''' column has to be added in all four places to round-trip.
''' </summary>
Public Class B2CExpress
    Inherits SysBaseCargo

    ''' <summary>
    ''' Chooses the SaveToDB branch: New_Obj inserts, Object_Changed updates, Object_In_DB writes
    ''' nothing, and anything else is refused. The setters below move Object_In_DB to Object_Changed
    ''' through ChangeObjStatus.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure text read through ErrorMessage. ClearData does not reset it, and the error handlers
    ''' append to it, so text from an earlier failed call can stay in front of a later message. Some
    ''' paths assign a fresh message instead of appending.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Primary key of the row. It is -1 after ClearData or a copy, it is set from DB_GetInsertID on
    ''' insert, and it is the only key in the update statement's WHERE clause.
    ''' </summary>
    Private lExpressID As Integer

    ''' <summary>
    ''' Links to other documents, all -1 after ClearData. Delete refuses an order once OrderBillID,
    ''' OutPreMainID, OutMainID or InMainID is above 0, and SaveToDB calls procedure 271 only when
    ''' OrderBillID is above 0.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lInMainID As Integer
    Private lShopID As Integer
    ''' <summary>
    ''' MaketToOutPreMain writes into this column, straight in the table, each order's 1-based
    ''' position in the ID list it was given; ClearData sets -1.
    ''' </summary>
    Private lB2CFeeID As Integer
    Private lOrderIdx As Integer

    Private strPlatformNo As String     '外部单号

    ''' <summary>
    ''' MakeMaterialPrice looks up the price valid on this date. On insert, a value before 1910,
    ''' such as the cleared 1/1/1900, is replaced with Now.
    ''' </summary>
    Private dtBookingDate As DateTime
    ''' <summary>
    ''' MakeUseStkCode takes stock codes only from B2CExprStkCode rows with this same corp number.
    ''' </summary>
    Private strExpressCorpNo As String

    Private strNomiExpressCorpNo As String


    ''' <summary>
    ''' On insert, an empty value falls back to login parameter 110. MaketAddExpress compares each
    ''' listed order's warehouse with this field rather than with the plan.
    ''' </summary>
    Private strWarehouseNo As String

    ''' <summary>
    ''' On insert, an empty value falls back to system value 21070. MakeMaterialPrice looks up
    ''' prices for this customer, and MaketToOutPreMain requires every order in one plan to share
    ''' it.
    ''' </summary>
    Private strB2CCustomerNo As String
    Private strB2CSaleNo As String

    Private dtMakeingDate As DateTime
    Private strMakeingPerson As String

    Private strDepartmentNo As String


    Private lB2CInnerType As Integer            '内部业务状态
    Private lB2CType As Integer
    ''' <summary>
    ''' GetSysFlowNo fills this from sequence 7002 at insert time only when it is still empty, so a
    ''' number set beforehand, or carried over by CopyFromDB, is kept.
    ''' </summary>
    Private strB2CExpressNo As String           '快递单号
    ''' <summary>
    ''' The string overload of LoadFromDB looks orders up by this value, and SubCheckMaterialStk
    ''' names short orders by it.
    ''' </summary>
    Private strB2CTraceCode As String           '运单跟踪码
    ''' <summary>
    ''' MakeUseStkCode writes a stock code into this column straight in the table, bypassing this
    ''' field.
    ''' </summary>
    Private strB2CBarCode As String         '条码
    ''' <summary>
    ''' On insert, generated from sequence 3001 when empty; a value already present is saved as it
    ''' is.
    ''' </summary>
    Private strBarCode As String            '条码
    Private strShopItemCode As String
    Private strB2CAirCarrierCode As String      '航空公司
    ''' <summary>
    ''' Delete accepts an order only while this is 0 or below. The plan routines write their
    ''' allocation or cancel setting value into the column directly.
    ''' </summary>
    Private lB2CStatus As Integer           '状态
    Private lUrgenType As Integer

    Private lB2CPayType As Integer          '计费制
    Private lB2CPayMethod As Integer        '结算方式
    Private strB2CNote As String            '摘要


    Private strBuyerCode As String
    Private strBuyerName As String
    Private strBuyerTel As String
    Private strBuyerEmail As String
    Private strBuyerAddress As String
    Private lBuyerPaperType As Integer
    Private strBuyerPaperCode As String
    Private strB2CFromPsn As String         '发件人
    Private strB2CFromAddr As String        '发件地址
    Private strB2CFromCompany As String     '发件人公司
    Private strB2CFromZIP As String         '发件Zip
    Private strB2CFromMobile As String      '手机
    Private dtB2CFromDate As DateTime           '发件时间
    Private strB2CToPsn As String           '到件人
    Private strB2CToAddr As String          '到件地址
    Private strB2CToCompany As String           '到件人公司
    Private strB2CToZIP As String           '到件ZIP
    Private strB2CToMobile As String           '手机
    Private dtB2CToDate As DateTime         '到货时间
    Private strB2CFromProvinceNo As String
    Private strB2CFromCityNo As String
    Private strB2CFromAreaNo As String
    Private strB2CFromVillageNo As String

    Private strB2CFromPhone As String
    Private strB2CServiceNote As String
    Private strB2CToProvinceNo As String
    Private strB2CToCityNo As String
    Private strB2CToAreaNo As String
    Private strB2CToVillageNo As String
    Private strB2CToPhone As String


    Private strB2CDistributeNote As String
    Private lB2CStockType As Integer            '货物形式
    Private strB2CStockName As String
    ''' <summary>
    ''' CheckTotal overwrites the stored column with the sum of the order's item quantities.
    ''' </summary>
    Private cB2CStockQty As Decimal
    Private cB2CStockWt As Decimal
    Private cB2CStockVol As Decimal
    ''' <summary>
    ''' CheckTotal rebuilds the stored column as one "name X quantity" line per item.
    ''' </summary>
    Private strB2CStockNote As String


    Private lImpResultType As Integer           '导入结果
    Private strImpResultNote As String

    Private dtImpResulteDate As DateTime        '导入时间

    Private lReturnStatus As Integer            '已退货

    Private lReturnReson As Integer
    Private strReturnNote As String
    ''' <summary>
    ''' Derived, not entered: SaveToDB sets it to FeeRecv1 + FeeRecv2 - FeeRecv3 + FeeRecv4 +
    ''' FeeRecv5 before writing, and CheckTotal computes the same formula in SQL.
    ''' </summary>
    Private cFeeRecvTotal As Decimal
    ''' <summary>
    ''' Derived in SaveToDB and in CheckTotal as the plain sum of the five cost amounts.
    ''' </summary>
    Private cFeeCostTotal As Decimal

    ''' <summary>
    ''' Stored and reloaded only; none of the totals computed in this class use it.
    ''' </summary>
    Private cFeeExchRate As Decimal
    ''' <summary>
    ''' Set in SaveToDB to the receivable total minus the cost total, e.g. 115 - 40 = 75.
    ''' </summary>
    Private cFeeProfitTotal As Decimal
    ''' <summary>
    ''' CheckTotal and MakeMaterialPrice write item sums into this column directly in the table.
    ''' </summary>
    Private cFeeRecv1Amount As Decimal
    Private cFeeRecv2Amount As Decimal
    ''' <summary>
    ''' The only receipt amount that is subtracted when the receivable total is formed.
    ''' </summary>
    Private cFeeRecv3Amount As Decimal
    Private cFeeRecv4Amount As Decimal
    Private cFeeRecv5Amount As Decimal

    ''' <summary>
    ''' CheckTotal writes the sum of quantity times cost price of the order's items here.
    ''' </summary>
    Private cFeeCost1Amount As Decimal
    Private cFeeCost2Amount As Decimal
    Private cFeeCost3Amount As Decimal
    Private cFeeCost4Amount As Decimal
    Private cFeeCost5Amount As Decimal

    Private lB2CDistributeType As Integer

    Private strB2CSignNote As String

    Private dtPreSendDate As DateTime
    Private strDutyCorpNo As String
    Private strDutyPersonNo As String
    Private strCartLocateCode As String

    Private lInvoType As Integer                '发票形式
    Private strInvoHeader As String             '发票抬头

    ''' <summary>
    ''' Six site slots, each with a site code, in and out times and operators. They are stored and
    ''' reloaded as they are, and nothing in this class chooses or fills a slot.
    ''' </summary>
    Private strB2CSite1 As String               '中心1
    Private dtB2CInSiteTime1 As DateTime            '入中心1时间
    Private strB2CInSitePsn1 As String          '入中心1操作
    Private dtB2COutSiteTime1 As DateTime           '出中心1时间
    Private strB2COutSitePsn1 As String         '出中心1操作


    Private strB2CSite2 As String               '中心2
    Private dtB2CInSiteTime2 As DateTime            '入中心2时间
    Private strB2CInSitePsn2 As String          '入中心2操作
    Private dtB2COutSiteTime2 As DateTime           '出中心2时间
    Private strB2COutSitePsn2 As String         '出中心2操作

    Private strB2CSite3 As String               '中心3
    Private dtB2CInSiteTime3 As DateTime            '入中心3时间
    Private strB2CInSitePsn3 As String          '入中心3操作
    Private dtB2COutSiteTime3 As DateTime           '出中心3时间
    Private strB2COutSitePsn3 As String         '出中心3操作


    Private strB2CSite4 As String               '中心4
    Private dtB2CInSiteTime4 As DateTime            '入中心4时间
    Private strB2CInSitePsn4 As String          '入中心4操作
    Private dtB2COutSiteTime4 As DateTime           '出中心4时间
    Private strB2COutSitePsn4 As String         '出中心4操作

    Private strB2CSite5 As String               '中心5
    Private dtB2CInSiteTime5 As DateTime            '入中心5时间
    Private strB2CInSitePsn5 As String          '入中心5操作
    Private dtB2COutSiteTime5 As DateTime           '出中心5时间
    Private strB2COutSitePsn5 As String         '出中心5操作

    Private strB2CSite6 As String               '中心6
    Private dtB2CInSiteTime6 As DateTime            '入中心6时间
    Private strB2CInSitePsn6 As String          '入中心6操作
    Private dtB2COutSiteTime6 As DateTime           '出中心6时间
    Private strB2COutSitePsn6 As String         '出中心6操作

    Private lSitePayFlag As Integer
    Private strSitePaySite As String
    Private dtSitePayDate As Date

    Private strCurrOpSiteNo As String           '当前操作网点(目的地)
    Private dtCurrInDate As DateTime            '当前入站时间
    Private strCurrInPsn As String          '当前入站操作
    Private dtCurrOutDate As DateTime           '当前出站时间
    Private strCurrOutPsn As String         '当前出站操作

    Private strB2CSignPsn As String             '签收人
    Private dtB2CSignDate As DateTime           '签收时间
    Private lB2CSignStatus As Integer           '签收状态
    Private strB2CDistributePsn As String       '派送人
    Private dtB2CDistributeDate As DateTime     '派送时间
    Private strB2CToSiteNo As String            '派送点(目的地)
    Private dtB2CReachDate As DateTime          '达到时间
    Private lB2CSignPay As Integer              '签收后付款
    Private lB2CSiteStatus As Integer           '当前所在中心编号

    Private lCourierPayFlag As Integer
    Private strCourierPayPsn As String
    Private dtCourierPayDate As DateTime

    Public Sub New()
        ' Every instance starts as an empty New_Obj, so saving it without a load inserts a row.
        ' The service reference is not set here; SetService has to be called before any method
        ' that uses G_objService.
        SetDefaultNew()
    End Sub

    '功能：设置SERVICE
    '参数：WMS基本库主控台对象
    '返回：是否成功
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        ' The service is kept only when connected. Otherwise the previous service stays and False
        ' is returned.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    '对象状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' Sets the status directly, bypassing ChangeObjStatus. Callers use it to force an
            ' insert or to skip a save.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' The only way callers see why a call returned False. A check that refuses quietly,
            ' such as a negative key, leaves whatever text was already here.
            Return strErrorMsg
        End Get
    End Property

    '快递订单ID
    Public Property ExpressID() As Integer
        Get
            Return lExpressID
        End Get
        Set(ByVal value As Integer)
            ' Changing the key alone does not mark the object changed, so SaveToDB on an
            ' Object_In_DB object writes nothing.
            lExpressID = value
        End Set
    End Property

    '业务订单ID
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Each setter here marks the object changed only when the value differs. Assigning an
            ' equal value keeps Object_In_DB and avoids an update.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '产生店铺ID
    Public Property ShopID() As Integer
        Get
            Return lShopID
        End Get
        Set(ByVal Value As Integer)
            ' Integer setters compare by value, so assigning -1 to a cleared object leaves both
            ' the field and the status unchanged.
            If lShopID <> Value Then
                lShopID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出库计划ID
    Public Property OutPreMainID() As Integer
        Get
            Return lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            ' Setting this here does not attach the order to a plan's items. MaketToOutPreMain and
            ' MaketAddExpress write the column in the table themselves and rebuild the items.
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出库单ID
    Public Property OutMainID() As Integer
        Get
            Return lOutMainID
        End Get
        Set(ByVal Value As Integer)
            ' MakeWMSOut and MakeWMSOutCancel write this column straight to the table. An object
            ' loaded before them holds the old value and writes it back on its next update.
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    'B2C业务客户
    Public Property B2CCustomerNo() As String
        Get
            Return strB2CCustomerNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing as equal to "", so assigning Nothing to an empty
            ' field neither stores it nor marks a change.
            If strB2CCustomerNo <> Value Then
                strB2CCustomerNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'B2C条码
    Public Property B2CBarCode() As String
        Get
            Return strB2CBarCode
        End Get
        Set(ByVal Value As String)
            ' A value set here is overwritten in the table by MakeUseStkCode, which does not touch
            ' loaded objects.
            If strB2CBarCode <> Value Then
                strB2CBarCode = Value
                ChangeObjStatus()
            End If
        End Set

    End Property

    '快递订单类型
    Public Property B2CType() As Integer
        Get
            Return lB2CType
        End Get
        Set(ByVal Value As Integer)
            If lB2CType <> Value Then
                lB2CType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '快递订单状态
    Public Property B2CStatus() As Integer
        Get
            Return lB2CStatus
        End Get
        Set(ByVal Value As Integer)
            ' Changing the status here only marks the object. Delete reads the stored value
            ' through a separate instance, so a new status counts there only after SaveToDB has
            ' written it.
            If lB2CStatus <> Value Then
                lB2CStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '摘要文本
    Public Property B2CNote() As String
        Get
            Return strB2CNote
        End Get
        Set(ByVal Value As String)
            If strB2CNote <> Value Then
                strB2CNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '发件人
    Public Property B2CFromPsn() As String
        Get
            Return strB2CFromPsn
        End Get
        Set(ByVal Value As String)
            If strB2CFromPsn <> Value Then
                strB2CFromPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发件地址
    Public Property B2CFromAddr() As String
        Get
            Return strB2CFromAddr
        End Get
        Set(ByVal Value As String)
            If strB2CFromAddr <> Value Then
                strB2CFromAddr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发件人公司
    Public Property B2CFromCompany() As String
        Get
            Return strB2CFromCompany
        End Get
        Set(ByVal Value As String)
            If strB2CFromCompany <> Value Then
                strB2CFromCompany = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发件人ZIP
    Public Property B2CFromZIP() As String
        Get
            Return strB2CFromZIP
        End Get
        Set(ByVal Value As String)
            If strB2CFromZIP <> Value Then
                strB2CFromZIP = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发件人手机
    Public Property B2CFromMobile() As String
        Get
            Return strB2CFromMobile
        End Get
        Set(ByVal Value As String)
            If strB2CFromMobile <> Value Then
                strB2CFromMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '发件日期
    Public Property B2CFromDate() As DateTime
        Get
            Return dtB2CFromDate
        End Get
        Set(ByVal Value As DateTime)
            ' Dates compare to the tick, so a value that differs only in milliseconds marks a
            ' change even though the saved text, which stops at seconds, comes out the same.
            If dtB2CFromDate <> Value Then
                dtB2CFromDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件人
    Public Property B2CToPsn() As String
        Get
            Return strB2CToPsn
        End Get
        Set(ByVal Value As String)
            If strB2CToPsn <> Value Then
                strB2CToPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件地址
    Public Property B2CToAddr() As String
        Get
            Return strB2CToAddr
        End Get
        Set(ByVal Value As String)
            If strB2CToAddr <> Value Then
                strB2CToAddr = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件人公司
    Public Property B2CToCompany() As String
        Get
            Return strB2CToCompany
        End Get
        Set(ByVal Value As String)
            If strB2CToCompany <> Value Then
                strB2CToCompany = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件人ZIP
    Public Property B2CToZIP() As String
        Get
            Return strB2CToZIP
        End Get
        Set(ByVal Value As String)
            If strB2CToZIP <> Value Then
                strB2CToZIP = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件人手机
    Public Property B2CToMobile() As String
        Get
            Return strB2CToMobile
        End Get
        Set(ByVal Value As String)
            If strB2CToMobile <> Value Then
                strB2CToMobile = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '到件日期
    Public Property B2CToDate() As DateTime
        Get
            Return dtB2CToDate
        End Get
        Set(ByVal Value As DateTime)
            If dtB2CToDate <> Value Then
                dtB2CToDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '货物形式
    Public Property B2CStockType() As Integer
        Get
            Return lB2CStockType
        End Get
        Set(ByVal Value As Integer)
            If lB2CStockType <> Value Then
                lB2CStockType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物名称
    Public Property B2CStockName() As String
        Get
            Return strB2CStockName
        End Get
        Set(ByVal Value As String)
            If strB2CStockName <> Value Then
                strB2CStockName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物数量
    Public Property B2CStockQty() As Decimal
        Get
            Return cB2CStockQty
        End Get
        Set(ByVal Value As Decimal)
            ' Decimal comparison ignores trailing zeros, so assigning 1.00 over 1.0 marks no
            ' change.
            If cB2CStockQty <> Value Then
                cB2CStockQty = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物重量
    Public Property B2CStockWt() As Decimal
        Get
            Return cB2CStockWt
        End Get
        Set(ByVal Value As Decimal)
            If cB2CStockWt <> Value Then
                cB2CStockWt = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物体积
    Public Property B2CStockVol() As Decimal
        Get
            Return cB2CStockVol
        End Get
        Set(ByVal Value As Decimal)
            If cB2CStockVol <> Value Then
                cB2CStockVol = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '货物摘要
    Public Property B2CStockNote() As String
        Get
            Return strB2CStockNote
        End Get
        Set(ByVal Value As String)
            If strB2CStockNote <> Value Then
                strB2CStockNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    'Trace码
    Public Property B2CTraceCode() As String
        Get
            Return strB2CTraceCode
        End Get
        Set(ByVal Value As String)
            ' Several orders may share a trace code; the string overload of LoadFromDB then loads
            ' whichever row the query returns first.
            If strB2CTraceCode <> Value Then
                strB2CTraceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '派送形式
    Public Property B2CDistributeType() As Integer
        Get
            Return lB2CDistributeType
        End Get
        Set(ByVal Value As Integer)
            If lB2CDistributeType <> Value Then
                lB2CDistributeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '派送摘要
    Public Property B2CDistributeNote() As String
        Get
            Return strB2CDistributeNote
        End Get
        Set(ByVal Value As String)
            If strB2CDistributeNote <> Value Then
                strB2CDistributeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '付款类型
    Public Property B2CPayType() As Integer
        Get
            Return lB2CPayType
        End Get
        Set(ByVal Value As Integer)
            If lB2CPayType <> Value Then
                lB2CPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前操作网点
    Public Property CurrOpSiteNo() As String
        Get
            Return strCurrOpSiteNo
        End Get
        Set(ByVal Value As String)
            If strCurrOpSiteNo <> Value Then
                strCurrOpSiteNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前入站日期
    Public Property CurrInDate() As Date
        Get
            Return dtCurrInDate
        End Get
        Set(ByVal Value As Date)
            If dtCurrInDate <> Value Then
                dtCurrInDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前入站操作
    Public Property CurrInPsn() As String
        Get
            Return strCurrInPsn
        End Get
        Set(ByVal Value As String)
            If strCurrInPsn <> Value Then
                strCurrInPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前出站日期
    Public Property CurrOutDate() As Date
        Get
            Return dtCurrOutDate
        End Get
        Set(ByVal Value As Date)
            If dtCurrOutDate <> Value Then
                dtCurrOutDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '当前出站操作
    Public Property CurrOutPsn() As String
        Get
            Return strCurrOutPsn
        End Get
        Set(ByVal Value As String)
            If strCurrOutPsn <> Value Then
                strCurrOutPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心1
    Public Property B2CSite1() As String
        Get
            Return strB2CSite1
        End Get
        Set(ByVal Value As String)
            If strB2CSite1 <> Value Then
                strB2CSite1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心1时间
    Public Property B2CInSiteTime1() As Date
        Get
            Return dtB2CInSiteTime1
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime1 <> Value Then
                dtB2CInSiteTime1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心1操作
    Public Property B2CInSitePsn1() As String
        Get
            Return strB2CInSitePsn1
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn1 <> Value Then
                strB2CInSitePsn1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心1时间
    Public Property B2COutSiteTime1() As Date
        Get
            Return dtB2COutSiteTime1
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime1 <> Value Then
                dtB2COutSiteTime1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心1操作
    Public Property B2COutSitePsn1() As String
        Get
            Return strB2COutSitePsn1
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn1 <> Value Then
                strB2COutSitePsn1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '中心2
    Public Property B2CSite2() As String
        Get
            Return strB2CSite2
        End Get
        Set(ByVal Value As String)
            If strB2CSite2 <> Value Then
                strB2CSite2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心2时间
    Public Property B2CInSiteTime2() As Date
        Get
            Return dtB2CInSiteTime2
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime2 <> Value Then
                dtB2CInSiteTime2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心2操作
    Public Property B2CInSitePsn2() As String
        Get
            Return strB2CInSitePsn2
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn2 <> Value Then
                strB2CInSitePsn2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心2时间
    Public Property B2COutSiteTime2() As Date
        Get
            Return dtB2COutSiteTime2
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime2 <> Value Then
                dtB2COutSiteTime2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心2操作
    Public Property B2COutSitePsn2() As String
        Get
            Return strB2COutSitePsn2
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn2 <> Value Then
                strB2COutSitePsn2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心3
    Public Property B2CSite3() As String
        Get
            Return strB2CSite3
        End Get
        Set(ByVal Value As String)
            If strB2CSite3 <> Value Then
                strB2CSite3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心3时间
    Public Property B2CInSiteTime3() As Date
        Get
            Return dtB2CInSiteTime3
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime3 <> Value Then
                dtB2CInSiteTime3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心3操作
    Public Property B2CInSitePsn3() As String
        Get
            Return strB2CInSitePsn3
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn3 <> Value Then
                strB2CInSitePsn3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心3时间
    Public Property B2COutSiteTime3() As Date
        Get
            Return dtB2COutSiteTime3
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime3 <> Value Then
                dtB2COutSiteTime3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心3操作
    Public Property B2COutSitePsn3() As String
        Get
            Return strB2COutSitePsn3
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn3 <> Value Then
                strB2COutSitePsn3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '中心4
    Public Property B2CSite4() As String
        Get
            Return strB2CSite4
        End Get
        Set(ByVal Value As String)
            If strB2CSite4 <> Value Then
                strB2CSite4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心4时间
    Public Property B2CInSiteTime4() As Date
        Get
            Return dtB2CInSiteTime4
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime4 <> Value Then
                dtB2CInSiteTime4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心4操作
    Public Property B2CInSitePsn4() As String
        Get
            Return strB2CInSitePsn4
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn4 <> Value Then
                strB2CInSitePsn4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心4时间
    Public Property B2COutSiteTime4() As Date
        Get
            Return dtB2COutSiteTime4
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime4 <> Value Then
                dtB2COutSiteTime4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心4操作
    Public Property B2COutSitePsn4() As String
        Get
            Return strB2COutSitePsn4
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn4 <> Value Then
                strB2COutSitePsn4 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心5
    Public Property B2CSite5() As String
        Get
            Return strB2CSite5
        End Get
        Set(ByVal Value As String)
            If strB2CSite5 <> Value Then
                strB2CSite5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心5时间
    Public Property B2CInSiteTime5() As Date
        Get
            Return dtB2CInSiteTime5
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime5 <> Value Then
                dtB2CInSiteTime5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心5操作
    Public Property B2CInSitePsn5() As String
        Get
            Return strB2CInSitePsn5
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn5 <> Value Then
                strB2CInSitePsn5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心5时间
    Public Property B2COutSiteTime5() As Date
        Get
            Return dtB2COutSiteTime5
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime5 <> Value Then
                dtB2COutSiteTime5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心5操作
    Public Property B2COutSitePsn5() As String
        Get
            Return strB2COutSitePsn5
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn5 <> Value Then
                strB2COutSitePsn5 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '中心6
    Public Property B2CSite6() As String
        Get
            Return strB2CSite6
        End Get
        Set(ByVal Value As String)
            If strB2CSite6 <> Value Then
                strB2CSite6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心6时间
    Public Property B2CInSiteTime6() As Date
        Get
            Return dtB2CInSiteTime6
        End Get
        Set(ByVal Value As Date)
            If dtB2CInSiteTime6 <> Value Then
                dtB2CInSiteTime6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入中心6操作
    Public Property B2CInSitePsn6() As String
        Get
            Return strB2CInSitePsn6
        End Get
        Set(ByVal Value As String)
            If strB2CInSitePsn6 <> Value Then
                strB2CInSitePsn6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心6时间
    Public Property B2COutSiteTime6() As Date
        Get
            Return dtB2COutSiteTime6
        End Get
        Set(ByVal Value As Date)
            If dtB2COutSiteTime6 <> Value Then
                dtB2COutSiteTime6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '出中心6操作
    Public Property B2COutSitePsn6() As String
        Get
            Return strB2COutSitePsn6
        End Get
        Set(ByVal Value As String)
            If strB2COutSitePsn6 <> Value Then
                strB2COutSitePsn6 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单日期
    Public Property MakeingDate() As DateTime
        Get
            Return dtMakeingDate
        End Get
        Set(ByVal Value As DateTime)
            If dtMakeingDate <> Value Then
                dtMakeingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '制单人
    Public Property MakeingPerson() As String
        Get
            Return strMakeingPerson
        End Get
        Set(ByVal Value As String)
            If strMakeingPerson <> Value Then
                strMakeingPerson = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '负责部门
    Public Property DepartmentNo() As String
        Get
            Return strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo <> Value Then
                strDepartmentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '签收人
    Public Property B2CSignPsn() As String
        Get
            Return strB2CSignPsn
        End Get
        Set(ByVal Value As String)
            If strB2CSignPsn <> Value Then
                strB2CSignPsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '签收时间
    Public Property B2CSignDate() As DateTime
        Get
            Return dtB2CSignDate
        End Get
        Set(ByVal Value As DateTime)
            If dtB2CSignDate <> Value Then
                dtB2CSignDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '签收状态
    Public Property B2CSignStatus() As Integer
        Get
            Return lB2CSignStatus
        End Get
        Set(ByVal Value As Integer)
            If lB2CSignStatus <> Value Then
                lB2CSignStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '快递单号
    Public Property B2CExpressNo() As String
        Get
            Return strB2CExpressNo
        End Get
        Set(ByVal Value As String)
            ' A number set here before the first save is kept, because GetSysFlowNo fills only an
            ' empty one.
            If strB2CExpressNo <> Value Then
                strB2CExpressNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '到件电话
    Public Property B2CToPhone() As String
        Get
            Return strB2CToPhone
        End Get
        Set(ByVal Value As String)
            If strB2CToPhone <> Value Then
                strB2CToPhone = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发件电话
    Public Property B2CFromPhone() As String
        Get
            Return strB2CFromPhone
        End Get
        Set(ByVal Value As String)
            If strB2CFromPhone <> Value Then
                strB2CFromPhone = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '服务摘要
    Public Property B2CServiceNote() As String
        Get
            Return strB2CServiceNote
        End Get
        Set(ByVal Value As String)
            If strB2CServiceNote <> Value Then
                strB2CServiceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '派送点
    Public Property B2CToSiteNo() As String
        Get
            Return strB2CToSiteNo
        End Get
        Set(ByVal Value As String)
            If strB2CToSiteNo <> Value Then
                strB2CToSiteNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '派送人
    Public Property B2CDistributePsn() As String
        Get
            Return strB2CDistributePsn
        End Get
        Set(ByVal Value As String)
            If strB2CDistributePsn <> Value Then
                strB2CDistributePsn = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '派送时间
    Public Property B2CDistributeDate() As DateTime
        Get
            Return dtB2CDistributeDate
        End Get
        Set(ByVal Value As DateTime)
            If dtB2CDistributeDate <> Value Then
                dtB2CDistributeDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '签收摘要
    Public Property B2CSignNote() As String
        Get
            Return strB2CSignNote
        End Get
        Set(ByVal Value As String)
            If strB2CSignNote <> Value Then
                strB2CSignNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '航空公司
    Public Property B2CAirCarrierCode() As String
        Get
            Return strB2CAirCarrierCode
        End Get
        Set(ByVal Value As String)
            If strB2CAirCarrierCode <> Value Then
                strB2CAirCarrierCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '付款方式
    Public Property B2CPayMethod() As Integer
        Get
            Return lB2CPayMethod
        End Get
        Set(ByVal Value As Integer)
            If lB2CPayMethod <> Value Then
                lB2CPayMethod = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '内部状态
    Public Property B2CInnerType() As Integer
        Get
            Return lB2CInnerType
        End Get
        Set(ByVal Value As Integer)
            If lB2CInnerType <> Value Then
                lB2CInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '达到时间
    Public Property B2CReachDate() As DateTime
        Get
            Return dtB2CReachDate
        End Get
        Set(ByVal Value As DateTime)
            If dtB2CReachDate <> Value Then
                dtB2CReachDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property B2CSiteStatus() As Integer
        Get
            Return lB2CSiteStatus
        End Get
        Set(ByVal Value As Integer)
            If lB2CSiteStatus <> Value Then
                lB2CSiteStatus = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '是否已退货
    Public Property ReturnStatus() As Integer
        Get
            Return lReturnStatus
        End Get
        Set(ByVal value As Integer)
            If lReturnStatus <> value Then
                lReturnStatus = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '是否已经中心付款
    Public Property SitePayFlag() As Integer
        Get
            Return lSitePayFlag
        End Get
        Set(ByVal value As Integer)
            If lSitePayFlag <> value Then
                lSitePayFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心付款网点
    Public Property SitePaySite() As String
        Get
            Return strSitePaySite
        End Get
        Set(ByVal value As String)
            If strSitePaySite <> value Then
                strSitePaySite = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心付款日期
    Public Property SitePayDate() As Date
        Get
            Return dtSitePayDate
        End Get
        Set(ByVal value As Date)
            If dtSitePayDate <> value Then
                dtSitePayDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '是否已经快递员付款
    Public Property CourierPayFlag() As Integer
        Get
            Return lCourierPayFlag
        End Get
        Set(ByVal value As Integer)
            If lCourierPayFlag <> value Then
                lCourierPayFlag = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '快递员付款员工
    Public Property CourierPayPsn() As String
        Get
            Return strCourierPayPsn
        End Get
        Set(ByVal value As String)
            If strCourierPayPsn <> value Then
                strCourierPayPsn = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '快递员付款日期
    Public Property CourierPayDate() As Date
        Get
            Return dtCourierPayDate
        End Get
        Set(ByVal value As Date)
            If dtCourierPayDate <> value Then
                dtCourierPayDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '退货原因
    Public Property ReturnReson() As Integer
        Get
            Return lReturnReson
        End Get
        Set(ByVal value As Integer)
            If lReturnReson <> value Then
                lReturnReson = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '退货摘要
    Public Property ReturnNote() As String
        Get
            Return strReturnNote
        End Get
        Set(ByVal value As String)
            If strReturnNote <> value Then
                strReturnNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '条码
    Public Property BarCode() As String
        Get
            Return strBarCode
        End Get
        Set(ByVal value As String)
            ' A bar code set here before the first save is kept; sequence 3001 is used only when
            ' it is empty at insert.
            If strBarCode <> value Then
                strBarCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '外部单号
    Public Property PlatformNo() As String
        Get
            Return strPlatformNo
        End Get
        Set(ByVal value As String)
            If strPlatformNo <> value Then
                strPlatformNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '紧急程度
    Public Property UrgenType() As Integer
        Get
            Return lUrgenType
        End Get
        Set(ByVal value As Integer)
            If lUrgenType <> value Then
                lUrgenType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '预约时间
    Public Property PreSendDate() As DateTime
        Get
            Return dtPreSendDate
        End Get
        Set(ByVal value As DateTime)
            If dtPreSendDate <> value Then
                dtPreSendDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '预约时间
    Public Property BookingDate() As DateTime
        Get
            Return dtBookingDate
        End Get
        Set(ByVal value As DateTime)
            If dtBookingDate <> value Then
                dtBookingDate = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '预约快递公司
    Public Property ExpressCorpNo() As String
        Get
            Return strExpressCorpNo
        End Get
        Set(ByVal value As String)
            If strExpressCorpNo <> value Then
                strExpressCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '实际快递公司
    Public Property NomiExpressCorpNo() As String
        Get
            Return strNomiExpressCorpNo
        End Get
        Set(ByVal value As String)
            If strNomiExpressCorpNo <> value Then
                strNomiExpressCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CFromProvinceNo() As String
        Get
            Return strB2CFromProvinceNo
        End Get
        Set(ByVal value As String)
            If strB2CFromProvinceNo <> value Then
                strB2CFromProvinceNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CFromCityNo() As String
        Get
            Return strB2CFromCityNo
        End Get
        Set(ByVal value As String)
            If strB2CFromCityNo <> value Then
                strB2CFromCityNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CFromAreaNo() As String
        Get
            Return strB2CFromAreaNo
        End Get
        Set(ByVal value As String)
            If strB2CFromAreaNo <> value Then
                strB2CFromAreaNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CFromVillageNo() As String
        Get
            Return strB2CFromVillageNo
        End Get
        Set(ByVal value As String)
            If strB2CFromVillageNo <> value Then
                strB2CFromVillageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CToProvinceNo() As String
        Get
            Return strB2CToProvinceNo
        End Get
        Set(ByVal value As String)
            If strB2CToProvinceNo <> value Then
                strB2CToProvinceNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CToCityNo() As String
        Get
            Return strB2CToCityNo
        End Get
        Set(ByVal value As String)
            If strB2CToCityNo <> value Then
                strB2CToCityNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CToAreaNo() As String
        Get
            Return strB2CToAreaNo
        End Get
        Set(ByVal value As String)
            If strB2CToAreaNo <> value Then
                strB2CToAreaNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property B2CToVillageNo() As String
        Get
            Return strB2CToVillageNo
        End Get
        Set(ByVal value As String)
            If strB2CToVillageNo <> value Then
                strB2CToVillageNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '责任公司
    Public Property DutyCorpNo() As String
        Get
            Return strDutyCorpNo
        End Get
        Set(ByVal value As String)
            If strDutyCorpNo <> value Then
                strDutyCorpNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '责任人员
    Public Property DutyPersonNo() As String
        Get
            Return strDutyPersonNo
        End Get
        Set(ByVal value As String)
            If strDutyPersonNo <> value Then
                strDutyPersonNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '车辆货位
    Public Property CartLocateCode() As String
        Get
            Return strCartLocateCode
        End Get
        Set(ByVal value As String)
            If strCartLocateCode <> value Then
                strCartLocateCode = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '销售编号
    Public Property B2CSaleNo() As String
        Get
            Return strB2CSaleNo
        End Get
        Set(ByVal value As String)
            If strB2CSaleNo <> value Then
                strB2CSaleNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '发票类型
    Public Property InvoType() As Integer
        Get
            Return lInvoType
        End Get
        Set(ByVal value As Integer)
            If lInvoType <> value Then
                lInvoType = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '发票抬头
    Public Property InvoHeader() As String
        Get
            Return strInvoHeader
        End Get
        Set(ByVal value As String)
            If strInvoHeader <> value Then
                strInvoHeader = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '订单序
    Public Property OrderIdx() As Integer
        Get
            Return lOrderIdx
        End Get
        Set(ByVal value As Integer)
            If lOrderIdx <> value Then
                lOrderIdx = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImpResultType() As Integer
        Get
            Return lImpResultType
        End Get
        Set(ByVal value As Integer)
            If lImpResultType <> value Then
                lImpResultType = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '导入结果原因
    Public Property ImpResultNote() As String
        Get
            Return strImpResultNote
        End Get
        Set(ByVal value As String)
            If strImpResultNote <> value Then
                strImpResultNote = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '中心收件ID
    Public Property B2CFeeID() As Integer
        Get
            Return lB2CFeeID
        End Get
        Set(ByVal value As Integer)
            If lB2CFeeID <> value Then
                lB2CFeeID = value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '操作仓库
    Public Property WareHouseNo() As String
        Get
            Return strWarehouseNo
        End Get
        Set(ByVal value As String)
            ' MaketAddExpress checks listed orders against this value, so it should hold the
            ' plan's warehouse before orders are added.
            If strWarehouseNo <> value Then
                strWarehouseNo = value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '入库计划ID
    Public Property InMainID() As Integer
        Get
            Return lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '电商买家编号
    Public Property BuyerCode() As String
        Get
            Return strBuyerCode
        End Get
        Set(ByVal Value As String)
            If strBuyerCode <> Value Then
                strBuyerCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '电商买家名称
    Public Property BuyerName() As String
        Get
            Return strBuyerName
        End Get
        Set(ByVal Value As String)
            If strBuyerName <> Value Then
                strBuyerName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '电商买家电话
    Public Property BuyerTel() As String
        Get
            Return strBuyerTel
        End Get
        Set(ByVal Value As String)
            If strBuyerTel <> Value Then
                strBuyerTel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '电商买家邮件
    Public Property BuyerEmail() As String
        Get
            Return strBuyerEmail
        End Get
        Set(ByVal Value As String)
            If strBuyerEmail <> Value Then
                strBuyerEmail = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '电商买家地址
    Public Property BuyerAddress() As String
        Get
            Return strBuyerAddress
        End Get
        Set(ByVal Value As String)
            If strBuyerAddress <> Value Then
                strBuyerAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '买家证件类型
    Public Property BuyerPaperType() As Integer
        Get
            Return lBuyerPaperType
        End Get
        Set(ByVal Value As Integer)
            If lBuyerPaperType <> Value Then
                lBuyerPaperType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '买家证件号码
    Public Property BuyerPaperCode() As String
        Get
            Return strBuyerPaperCode
        End Get
        Set(ByVal Value As String)
            If strBuyerPaperCode <> Value Then
                strBuyerPaperCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '小件业务总收款
    Public Property FeeRecvTotal() As Decimal
        Get
            Return cFeeRecvTotal
        End Get
        Set(ByVal Value As Decimal)
            If cFeeRecvTotal <> Value Then
                cFeeRecvTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '小件业务总付款
    Public Property FeeCostTotal() As Decimal
        Get
            Return cFeeCostTotal
        End Get
        Set(ByVal Value As Decimal)
            If cFeeCostTotal <> Value Then
                cFeeCostTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '汇率
    Public Property FeeExchRate() As Decimal
        Get
            Return cFeeExchRate
        End Get
        Set(ByVal Value As Decimal)
            ' The rate is not applied to any amount in this class; it is only carried to and from
            ' the column.
            If cFeeExchRate <> Value Then
                cFeeExchRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '利润
    Public Property FeeProfitTotal() As Decimal
        Get
            Return cFeeProfitTotal
        End Get
        Set(ByVal Value As Decimal)
            If cFeeProfitTotal <> Value Then
                cFeeProfitTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务收入一
    Public Property FeeRecv1Amount() As Decimal
        Get
            Return cFeeRecv1Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeRecv1Amount <> Value Then
                cFeeRecv1Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务收入二
    Public Property FeeRecv2Amount() As Decimal
        Get
            Return cFeeRecv2Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeRecv2Amount <> Value Then
                cFeeRecv2Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '业务收入三
    Public Property FeeRecv3Amount() As Decimal
        Get
            Return cFeeRecv3Amount
        End Get
        Set(ByVal Value As Decimal)
            ' Raising this amount lowers the receivable total at the next save: receipts 100, 0,
            ' 10, 0, 0 give 90.
            If cFeeRecv3Amount <> Value Then
                cFeeRecv3Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务收入四
    Public Property FeeRecv4Amount() As Decimal
        Get
            Return cFeeRecv4Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeRecv4Amount <> Value Then
                cFeeRecv4Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务收入五
    Public Property FeeRecv5Amount() As Decimal
        Get
            Return cFeeRecv5Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeRecv5Amount <> Value Then
                cFeeRecv5Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务付款一
    Public Property FeeCost1Amount() As Decimal
        Get
            Return cFeeCost1Amount
        End Get
        Set(ByVal Value As Decimal)
            ' CheckTotal recomputes the stored column from item costs, so a value set here lasts
            ' only until that runs.
            If cFeeCost1Amount <> Value Then
                cFeeCost1Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务付款二
    Public Property FeeCost2Amount() As Decimal
        Get
            Return cFeeCost2Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeCost2Amount <> Value Then
                cFeeCost2Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务付款三
    Public Property FeeCost3Amount() As Decimal
        Get
            Return cFeeCost3Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeCost3Amount <> Value Then
                cFeeCost3Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务付款四
    Public Property FeeCost4Amount() As Decimal
        Get
            Return cFeeCost4Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeCost4Amount <> Value Then
                cFeeCost4Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '业务付款五
    Public Property FeeCost5Amount() As Decimal
        Get
            Return cFeeCost5Amount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeCost5Amount <> Value Then
                cFeeCost5Amount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    '功能：从数据库装载B2CExpress
    '返回：是否成功
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Runtime errors from here on go to L1, which clears the object. The negative-key return
        ' below happens before any database call and leaves the fields untouched.
        On Error GoTo L1

        ' Without a key, the current ExpressID is used. A key that is still negative returns False
        ' without setting ErrorMessage.
        If lKey < 0 Then lKey = Me.lExpressID

        If lKey < 0 Then Return False

        ' Default result; only the successful branch below sets True.
        LoadFromDB = False

        ' A lost connection sets a message and clears the object through L1, unlike a negative
        ' key, which leaves the object as it was.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is adopted only after the row has been read. On any failure ClearData
                ' resets ExpressID to -1 instead.
                Me.lExpressID = lKey
                LoadFromDB = True
            Else
                GoTo L1
            End If
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set only after LoadDataFromDB. The PreSendDate setter calls ChangeObjStatus during the
        ' load, and this assignment keeps that from leaving the object marked changed.
        Me.lObjStatus = SysConst.SysObjStatusConstants.Object_In_DB

        Exit Function
' On any failure the object is cleared to an empty New_Obj. A failed reload therefore discards the
' field values held before.
L1:
        ' Clear unsaved data due to error
        ClearData()
        ' ErrorMessage accumulates: text set before the jump is kept, and the runtime error text
        ' is appended.
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function
    '从数据库装载
    Public Function LoadFromDB(ByVal strTraceCode As String) As Boolean

        On Error GoTo L0
        ' A Nothing argument raises on .Length, lands in L0 and clears the object.
        If strTraceCode.Length = 0 Then
            strErrorMsg = "B2CTraceCode不能为空!"
            Return False
        End If

        Dim rsMy As Recordset
        ' When several orders share a trace code, only the first returned row is used.
        rsMy = G_objService.DB_ExecSelectSQL("Select ExpressID From B2CExpress Where B2CTraceCode='" & G_objService.SB_FormatSQLString(strTraceCode) & "'", False)
        If rsMy.EOF = False Then
            If LoadDataFromDB(CInt(G_objService.SB_MyVal(rsMy.Fields.Item("ExpressID").Value))) Then
                Me.lExpressID = CInt(G_objService.SB_MyVal(rsMy.Fields.Item("ExpressID").Value))
                ' As in the integer overload, the status is set after LoadDataFromDB has already
                ' run the PreSendDate setter.
                Me.lObjStatus = SysConst.SysObjStatusConstants.Object_In_DB
                LoadFromDB = True
                Exit Function
            End If
        Else
            ' No matching row returns False with no ErrorMessage, and the current data stays as it
            ' was.
            Exit Function
        End If

' Reached only when the row was found but loading failed, or on a runtime error; the object is
' then cleared.
L0:
        ' Clear unsaved data due to error
        ClearData()
        Me.strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    '功能：从数据库拷贝派车单
    '参数：派车单ID-->快递订单ID
    '返回：是否成功
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Errors inside the load are handled by LoadFromDB's own handler; this method adds only
        ' the key checks and the status change.
        If lKey < 0 Then lKey = Me.lExpressID

        ' Still negative means there is nothing to copy; ErrorMessage is not set.
        If lKey < 0 Then Return False

        ' When the object already holds this saved row, it is only re-marked New_Obj without
        ' reloading.
        If lKey = Me.lExpressID And Me.lObjStatus = SysConst.SysObjStatusConstants.Object_In_DB Then
            Me.lObjStatus = SysConst.SysObjStatusConstants.NEW_Obj
            Return True
        Else
            ' A failed load leaves this object cleared by LoadFromDB, with the reason in
            ' ErrorMessage.
            If Me.LoadFromDB(lKey) Then
                ' After a copy the object is New_Obj, so SaveToDB inserts a second row.
                ' B2CExpressNo and BarCode are carried over, since they are generated only when
                ' empty.
                Me.lExpressID = -1

                Me.lObjStatus = SysConst.SysObjStatusConstants.NEW_Obj
                CopyFromDB = True
            Else
                Return False
            End If
        End If
    End Function

    '功能：保存数据到数据库
    '返回：是否成功
    Public Function SaveToDB() As Boolean
        ' Runtime errors and the explicit failure paths below all end in L1, which forces False.
        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            '业务金额汇总
            cFeeRecvTotal = cFeeRecv1Amount + cFeeRecv2Amount - cFeeRecv3Amount + cFeeRecv4Amount + cFeeRecv5Amount
            ' Example: receipts 100, 20, 5, 0, 0 give 100 + 20 - 5 = 115, and costs 30, 10, 0, 0,
            ' 0 give 40; the profit set next is 75.
            cFeeCostTotal = cFeeCost1Amount + cFeeCost2Amount + cFeeCost3Amount + cFeeCost4Amount + cFeeCost5Amount

            ' Totals and profit are recomputed on every save, even for Object_In_DB where nothing
            ' is written. Values set through FeeRecvTotal, FeeCostTotal or FeeProfitTotal are
            ' therefore overwritten.
            cFeeProfitTotal = cFeeRecvTotal - cFeeCostTotal
            Select Case lObjStatus
                ' Insert path: numbering and defaults are filled in before the SQL text is built,
                ' so the generated values go into the same statement.
                Case SysConst.SysObjStatusConstants.New_Obj
                    ' Runs before GetInsertSQL, so a newly drawn B2CExpressNo is part of the
                    ' inserted row.
                    GetSysFlowNo()
                    ' An empty warehouse or customer falls back to defaults read from the service.
                    If strWarehouseNo.Length = 0 Then strWarehouseNo = G_objService.LG_GetParaStr(110)

                    If strB2CCustomerNo.Length = 0 Then
                        strB2CCustomerNo = G_objService.DB_GetSystemValue(21070)
                    End If
                    ' Dates before 1910 count as unset, matching the 1/1/1900 written by
                    ' ClearData, and are replaced with Now.
                    If dtBookingDate < #1/1/1910# Then dtBookingDate = Now
                    If dtMakeingDate < #1/1/1910# Then dtMakeingDate = Now
                    ' An empty maker falls back to login parameter 101.
                    If strMakeingPerson.Length = 0 Then strMakeingPerson = G_objService.LG_GetParaStr(101)

                    ' A bar code is generated from its flow-number sequence only when empty.
                    If strBarCode.Length = 0 Then strBarCode = G_objService.FL_GenerateFlowNo(3001, "")

                    ' The full column list is written, including every field still at its cleared
                    ' default.
                    strSQL = Me.GetInsertSQL()
                    ' DB_GetInsertID returns the new ExpressID; 0 or below counts as a failed
                    ' insert.
                    lExpressID = G_objService.DB_GetInsertID(strSQL, False)
                    If lExpressID > 0 Then
                        Me.ObjStatus = SysConst.SysObjStatusConstants.Object_In_DB
                        SaveToDB = True
                        ' The linked order bill is passed to stored routine 271, with 0 after an
                        ' insert and 1 after an update.
                        If lOrderBillID > 0 Then
                            ExecProcedure(G_objService, 271, 0, lOrderBillID, 0, "", "")
                        End If

                    Else
                        ' The status stays New_Obj, so another SaveToDB retries the insert and
                        ' keeps the B2CExpressNo and BarCode drawn on the first attempt.
                        Me.strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If

                Case SysConst.SysObjStatusConstants.Object_Changed
                    ' The update writes every column from the fields, including the totals
                    ' recomputed just above.
                    strSQL = Me.GetUpdateSQL()
                    ' On failure the status stays Object_Changed, so a later save tries the update
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        Me.ObjStatus = SysConst.SysObjStatusConstants.Object_In_DB
                        SaveToDB = True

                        If lOrderBillID > 0 Then
                            ExecProcedure(G_objService, 271, 1, lOrderBillID, 0, "", "")
                        End If
                    Else
                        Me.strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If

                ' An unchanged object reports success without touching the database.
                Case SysConst.SysObjStatusConstants.Object_In_DB
                    SaveToDB = True

                ' Object_Deleted or any other status is refused.
                Case Else
                    Me.strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
            ' Returning here keeps the success path out of the L1 handler below, which would force
            ' False.
            Return SaveToDB
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    '功能：从数据库删除
    '参数：ID
    '返回：是否成功
    'Oct 30, 2005: Now Delete will delete express order that not begin process
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo L1

        Dim strSQL As String
        Dim objService As B2CExpress

        If lKey < 0 Then lKey = Me.lExpressID
        'Nov 17, 2005 Moved to here before clear data
        If lKey < 0 Then
            Me.strErrorMsg = "请输入编号!"
            Return False
        End If

        Delete = False


        If G_objService.DB_IsConnect Then
            '检查订单状态
            objService = New B2CExpress
            ' If ExpressID has no row, the load leaves this instance cleared, with status 0 and
            ' every link at -1, so the checks below pass and the delete statements are still sent.
            objService.SetService(G_objService)

            ' The guards below read the stored row through a separate instance, so unsaved edits
            ' in this object do not decide whether deletion is allowed.
            objService.LoadFromDB(lKey)

            ' Only orders whose B2CStatus is 0 or below can be deleted.
            If objService.B2CStatus > 0 Then
                Me.strErrorMsg = "已经审核，不可删除!"
                Return False
            End If

            ' An order linked to any order bill, outbound plan, outbound document or inbound plan
            ' cannot be deleted.
            If objService.OutPreMainID > 0 Or objService.OutMainID > 0 Or objService.OrderBillID > 0 Or objService.InMainID > 0 Then
                Me.strErrorMsg = "已经出库，不可删除!"
                Return False
            End If

            If objService.B2CStatus > 0 Then
                Me.strErrorMsg = "当前业务操作状态，不可删除!"
                Return False
            End If


            ' The order row and its per-order WMSOutPreItem rows go out in one batch, separated by
            ' line breaks.
            strSQL = "Delete From B2CExpress Where ExpressID= " & CStr(lKey) & vbCrLf
            strSQL = strSQL & "Delete From WMSOutPreItem Where ExpressID= " & CStr(lKey) & vbCrLf

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' From here the object no longer stands for a stored row; ClearData below also
                ' empties its fields.
                Me.lObjStatus = SysConst.SysObjStatusConstants.NEW_Obj
                Delete = True
            Else
                Me.strErrorMsg = "删除数据错误!"
                GoTo L1
            End If


            Delete = True
        Else
            Me.strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' clear data after delete
        ClearData()

        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    '功能：从数据库装载数据
    '参数：ID
    '返回：是否成功
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo L0

        Dim rsMy As Recordset

        ' Columns are read by name. A missing column raises and jumps to L0, and fields assigned
        ' before it keep their new values.
        rsMy = Me.G_objService.DB_ExecSelectSQL("Select * From B2CExpress Where ExpressID = " & CStr(lKey), False)

        ' No row gives False with no message. LoadFromDB(Integer) then clears the object through
        ' its handler, while the trace-code overload jumps to L0.
        If rsMy.EOF Then
            rsMy.Close()
            Return False
        Else
            ' Set before the columns are read; the L0 handler sets it back to False.
            LoadDataFromDB = True
            ' Fields are assigned directly, bypassing the setters, so these reads do not touch the
            ' status; PreSendDate further down is the one column read through its setter.
            lOrderBillID = G_objService.SB_MyVal(rsMy.Fields.Item("OrderBillID").Value)

            lShopID = G_objService.SB_MyVal(rsMy.Fields.Item("ShopID").Value)
            lOutPreMainID = G_objService.SB_MyVal(rsMy.Fields.Item("OutPreMainID").Value)
            lOutMainID = G_objService.SB_MyVal(rsMy.Fields.Item("OutMainID").Value)
            lInMainID = G_objService.SB_MyVal(rsMy.Fields.Item("InMainID").Value)

            strB2CCustomerNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CCustomerNo").Value)
            strB2CBarCode = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CBarCode").Value)
            lB2CType = G_objService.SB_MyVal(rsMy.Fields.Item("B2CType").Value)
            lB2CStatus = G_objService.SB_MyVal(rsMy.Fields.Item("B2CStatus").Value)
            strB2CNote = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CNote").Value)


            strBuyerCode = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerCode").Value)
            strBuyerName = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerName").Value)
            strBuyerTel = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerTel").Value)
            strBuyerEmail = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerEmail").Value)
            strBuyerAddress = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerAddress").Value)
            lBuyerPaperType = G_objService.SB_MyVal(rsMy.Fields.Item("BuyerPaperType").Value)
            strBuyerPaperCode = G_objService.SB_MyTrim(rsMy.Fields.Item("BuyerPaperCode").Value)


            strB2CFromPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromPsn").Value)
            strB2CFromAddr = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromAddr").Value)
            strB2CFromCompany = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromCompany").Value)
            strB2CFromZIP = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromZIP").Value)
            strB2CFromMobile = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromMobile").Value)
            dtB2CFromDate = G_objService.DB_MyDate(rsMy.Fields.Item("B2CFromDate").Value)
            strB2CToPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToPsn").Value)
            strB2CToAddr = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToAddr").Value)
            strB2CToCompany = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToCompany").Value)
            strB2CToZIP = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToZIP").Value)
            strB2CToMobile = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToMobile").Value)
            dtB2CToDate = G_objService.DB_MyDate(rsMy.Fields.Item("B2CToDate").Value)

            lB2CStockType = G_objService.SB_MyVal(rsMy.Fields.Item("B2CStockType").Value)
            strB2CStockName = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CStockName").Value)
            cB2CStockQty = G_objService.SB_MyVal(rsMy.Fields.Item("B2CStockQty").Value)
            cB2CStockWt = G_objService.SB_MyVal(rsMy.Fields.Item("B2CStockWt").Value)
            cB2CStockVol = G_objService.SB_MyVal(rsMy.Fields.Item("B2CStockVol").Value)

            strB2CStockNote = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CStockNote").Value)
            strB2CTraceCode = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CTraceCode").Value)
            lB2CDistributeType = G_objService.SB_MyVal(rsMy.Fields.Item("B2CDistributeType").Value)
            strB2CDistributeNote = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CDistributeNote").Value)
            lB2CPayType = G_objService.SB_MyVal(rsMy.Fields.Item("B2CPayType").Value)

            strCurrOpSiteNo = G_objService.SB_MyTrim(rsMy.Fields.Item("CurrOpSiteNo").Value)
            dtCurrInDate = G_objService.DB_MyDate(rsMy.Fields.Item("CurrInDate").Value)
            strCurrInPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("CurrInPsn").Value)
            dtCurrOutDate = G_objService.DB_MyDate(rsMy.Fields.Item("CurrOutDate").Value)
            strCurrOutPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("CurrOutPsn").Value)


            strB2CSite1 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite1").Value)
            dtB2CInSiteTime1 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime1").Value)
            strB2CInSitePsn1 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn1").Value)
            dtB2COutSiteTime1 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime1").Value)
            strB2COutSitePsn1 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn1").Value)

            strB2CSite2 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite2").Value)
            dtB2CInSiteTime2 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime2").Value)
            strB2CInSitePsn2 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn2").Value)
            dtB2COutSiteTime2 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime2").Value)
            strB2COutSitePsn2 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn2").Value)

            strB2CSite3 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite3").Value)
            dtB2CInSiteTime3 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime3").Value)
            strB2CInSitePsn3 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn3").Value)
            dtB2COutSiteTime3 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime3").Value)
            strB2COutSitePsn3 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn3").Value)


            strB2CSite4 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite4").Value)
            dtB2CInSiteTime4 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime4").Value)
            strB2CInSitePsn4 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn4").Value)
            dtB2COutSiteTime4 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime4").Value)
            strB2COutSitePsn4 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn4").Value)


            strB2CSite5 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite5").Value)
            dtB2CInSiteTime5 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime5").Value)
            strB2CInSitePsn5 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn5").Value)
            dtB2COutSiteTime5 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime5").Value)
            strB2COutSitePsn5 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn5").Value)

            strB2CSite6 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSite6").Value)
            dtB2CInSiteTime6 = G_objService.DB_MyDate(rsMy.Fields.Item("B2CInSiteTime6").Value)
            strB2CInSitePsn6 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CInSitePsn6").Value)
            dtB2COutSiteTime6 = G_objService.DB_MyDate(rsMy.Fields.Item("B2COutSiteTime6").Value)
            strB2COutSitePsn6 = G_objService.SB_MyTrim(rsMy.Fields.Item("B2COutSitePsn6").Value)


            dtMakeingDate = G_objService.DB_MyDate(rsMy.Fields.Item("MakeingDate").Value)
            strMakeingPerson = G_objService.SB_MyTrim(rsMy.Fields.Item("MakeingPerson").Value)

            strDepartmentNo = G_objService.SB_MyTrim(rsMy.Fields.Item("DepartmentNo").Value)

            strB2CSignPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSignPsn").Value)
            dtB2CSignDate = G_objService.DB_MyDate(rsMy.Fields.Item("B2CSignDate").Value)
            lB2CSignStatus = G_objService.SB_MyVal(rsMy.Fields.Item("B2CSignStatus").Value)

            strB2CExpressNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CExpressNo").Value)
            strB2CToPhone = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToPhone").Value)
            strB2CFromPhone = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromPhone").Value)
            strB2CServiceNote = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CServiceNote").Value)
            strB2CToSiteNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToSiteNo").Value)

            strB2CDistributePsn = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CDistributePsn").Value)
            dtB2CDistributeDate = G_objService.DB_MyDate(rsMy.Fields.Item("B2CDistributeDate").Value)


            strB2CSignNote = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSignNote").Value)
            strB2CAirCarrierCode = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CAirCarrierCode").Value)
            lB2CPayMethod = G_objService.SB_MyVal(rsMy.Fields.Item("B2CPayMethod").Value)
            lB2CInnerType = G_objService.SB_MyVal(rsMy.Fields.Item("B2CInnerType").Value)
            dtB2CReachDate = G_objService.DB_MyDate(rsMy.Fields.Item("B2CReachDate").Value)

            lB2CSiteStatus = G_objService.SB_MyVal(rsMy.Fields.Item("B2CSiteStatus").Value)

            lReturnStatus = G_objService.SB_MyVal(rsMy.Fields.Item("ReturnStatus").Value)
            lSitePayFlag = G_objService.SB_MyVal(rsMy.Fields.Item("SitePayFlag").Value)
            strSitePaySite = G_objService.SB_MyTrim(rsMy.Fields.Item("SitePaySite").Value)
            dtSitePayDate = G_objService.DB_MyDate(rsMy.Fields.Item("SitePayDate").Value)

            lCourierPayFlag = G_objService.SB_MyVal(rsMy.Fields.Item("CourierPayFlag").Value)
            strCourierPayPsn = G_objService.SB_MyTrim(rsMy.Fields.Item("CourierPayPsn").Value)
            dtCourierPayDate = G_objService.DB_MyDate(rsMy.Fields.Item("CourierPayDate").Value)

            lReturnReson = G_objService.SB_MyVal(rsMy.Fields.Item("ReturnReson").Value)
            strReturnNote = G_objService.SB_MyTrim(rsMy.Fields.Item("ReturnNote").Value)
            strBarCode = G_objService.SB_MyTrim(rsMy.Fields.Item("BarCode").Value)
            strPlatformNo = G_objService.SB_MyTrim(rsMy.Fields.Item("PlatformNo").Value)
            lUrgenType = G_objService.SB_MyVal(rsMy.Fields.Item("UrgenType").Value)

            ' Goes through the property setter, which calls ChangeObjStatus; the callers set the
            ' status afterwards.
            Me.PreSendDate = G_objService.DB_MyDate(rsMy.Fields.Item("PreSendDate").Value)
            dtBookingDate = G_objService.DB_MyDate(rsMy.Fields.Item("BookingDate").Value)
            strExpressCorpNo = G_objService.SB_MyTrim(rsMy.Fields.Item("ExpressCorpNo").Value)
            strNomiExpressCorpNo = G_objService.SB_MyTrim(rsMy.Fields.Item("NomiExpressCorpNo").Value)

            strB2CFromProvinceNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromProvinceNo").Value)
            strB2CFromCityNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromCityNo").Value)
            strB2CFromAreaNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromAreaNo").Value)
            strB2CFromVillageNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CFromVillageNo").Value)

            strB2CToProvinceNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToProvinceNo").Value)
            strB2CToCityNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToCityNo").Value)
            strB2CToAreaNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToAreaNo").Value)
            strB2CToVillageNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CToVillageNo").Value)

            strDutyCorpNo = G_objService.SB_MyTrim(rsMy.Fields.Item("DutyCorpNo").Value)
            strDutyPersonNo = G_objService.SB_MyTrim(rsMy.Fields.Item("DutyPersonNo").Value)
            strCartLocateCode = G_objService.SB_MyTrim(rsMy.Fields.Item("CartLocateCode").Value)

            strB2CSaleNo = G_objService.SB_MyTrim(rsMy.Fields.Item("B2CSaleNo").Value)
            lInvoType = G_objService.SB_MyVal(rsMy.Fields.Item("InvoType").Value)
            strInvoHeader = G_objService.SB_MyTrim(rsMy.Fields.Item("InvoHeader").Value)
            lOrderIdx = G_objService.SB_MyVal(rsMy.Fields.Item("OrderIdx").Value)

            lImpResultType = G_objService.SB_MyVal(rsMy.Fields.Item("ImpResultType").Value)
            strImpResultNote = G_objService.SB_MyTrim(rsMy.Fields.Item("ImpResultNote").Value)

            ' Totals and profit are loaded as stored. SaveToDB recomputes them from the individual
            ' amounts before it writes anything.
            cFeeRecvTotal = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecvTotal").Value)
            cFeeCostTotal = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCostTotal").Value)
            cFeeExchRate = G_objService.SB_MyVal(rsMy.Fields.Item("FeeExchRate").Value)
            cFeeProfitTotal = G_objService.SB_MyVal(rsMy.Fields.Item("FeeProfitTotal").Value)

            cFeeRecv1Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecv1Amount").Value)
            cFeeRecv2Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecv2Amount").Value)
            cFeeRecv3Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecv3Amount").Value)
            cFeeRecv4Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecv4Amount").Value)
            cFeeRecv5Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeRecv5Amount").Value)
            cFeeCost1Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCost1Amount").Value)
            cFeeCost2Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCost2Amount").Value)
            cFeeCost3Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCost3Amount").Value)
            cFeeCost4Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCost4Amount").Value)
            cFeeCost5Amount = G_objService.SB_MyVal(rsMy.Fields.Item("FeeCost5Amount").Value)
            lB2CFeeID = G_objService.SB_MyVal(rsMy.Fields.Item("B2CFeeID").Value)
            strWarehouseNo = G_objService.SB_MyTrim(rsMy.Fields.Item("WareHouseNo").Value)
        End If

        rsMy.Close()
        Exit Function

L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
    End Function

    '功能：获取修改SQL语句
    '返回：SQL语句
    Private Function GetUpdateSQL() As String
        ' Every column is written on each update, so the object must hold the full row. Any field
        ' left at its cleared default overwrites the stored value.
        Dim strSQL As String

        ' B2CCargoNos, B2CCargoCount and OPDateWMS, which other methods here write, are not in
        ' this SET list, so an update leaves those columns as they are.
        strSQL = "Update B2CExpress Set "

        ' Numbers are written without quotes; strings go inside single quotes after
        ' SB_FormatSQLString.
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","

        strSQL = strSQL & "ShopID=" & lShopID & ","
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "InMainID=" & lInMainID & ","

        strSQL = strSQL & "B2CCustomerNo='" & G_objService.SB_FormatSQLString(strB2CCustomerNo) & "',"
        strSQL = strSQL & "B2CBarCode='" & G_objService.SB_FormatSQLString(strB2CBarCode) & "',"
        strSQL = strSQL & "B2CType=" & lB2CType & ","
        strSQL = strSQL & "B2CStatus=" & lB2CStatus & ","

        strSQL = strSQL & "B2CNote='" & G_objService.SB_FormatSQLString(strB2CNote) & "',"
        strSQL = strSQL & "BuyerCode='" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
        strSQL = strSQL & "BuyerName='" & G_objService.SB_FormatSQLString(strBuyerName) & "',"
        strSQL = strSQL & "BuyerTel='" & G_objService.SB_FormatSQLString(strBuyerTel) & "',"
        strSQL = strSQL & "BuyerEmail='" & G_objService.SB_FormatSQLString(strBuyerEmail) & "',"

        strSQL = strSQL & "BuyerAddress='" & G_objService.SB_FormatSQLString(strBuyerAddress) & "',"
        strSQL = strSQL & "BuyerPaperType=" & lBuyerPaperType & ","
        strSQL = strSQL & "BuyerPaperCode='" & G_objService.SB_FormatSQLString(strBuyerPaperCode) & "',"
        strSQL = strSQL & "B2CFromPsn='" & G_objService.SB_FormatSQLString(strB2CFromPsn) & "',"
        strSQL = strSQL & "B2CFromAddr='" & G_objService.SB_FormatSQLString(strB2CFromAddr) & "',"
        strSQL = strSQL & "B2CFromCompany='" & G_objService.SB_FormatSQLString(strB2CFromCompany) & "',"
        strSQL = strSQL & "B2CFromZIP='" & G_objService.SB_FormatSQLString(strB2CFromZIP) & "',"
        strSQL = strSQL & "B2CFromMobile='" & G_objService.SB_FormatSQLString(strB2CFromMobile) & "',"
        ' Dates go out as yyyy-MM-dd HH:mm:ss text literals.
        strSQL = strSQL & "B2CFromDate='" & Format(dtB2CFromDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "B2CToPsn='" & G_objService.SB_FormatSQLString(strB2CToPsn) & "',"
        strSQL = strSQL & "B2CToAddr='" & G_objService.SB_FormatSQLString(strB2CToAddr) & "',"
        strSQL = strSQL & "B2CToCompany='" & G_objService.SB_FormatSQLString(strB2CToCompany) & "',"
        strSQL = strSQL & "B2CToZIP='" & G_objService.SB_FormatSQLString(strB2CToZIP) & "',"
        strSQL = strSQL & "B2CToMobile='" & G_objService.SB_FormatSQLString(strB2CToMobile) & "',"
        strSQL = strSQL & "B2CToDate='" & Format(dtB2CToDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "B2CStockType=" & lB2CStockType & ","
        strSQL = strSQL & "B2CStockName='" & G_objService.SB_FormatSQLString(strB2CStockName) & "',"
        strSQL = strSQL & "B2CStockQty=" & cB2CStockQty & ","
        strSQL = strSQL & "B2CStockWt=" & cB2CStockWt & ","
        strSQL = strSQL & "B2CStockVol=" & cB2CStockVol & ","

        strSQL = strSQL & "B2CStockNote='" & G_objService.SB_FormatSQLString(strB2CStockNote) & "',"
        strSQL = strSQL & "B2CTraceCode='" & G_objService.SB_FormatSQLString(strB2CTraceCode) & "',"
        strSQL = strSQL & "B2CDistributeType =" & lB2CDistributeType & ","
        strSQL = strSQL & "B2CDistributeNote='" & G_objService.SB_FormatSQLString(strB2CDistributeNote) & "',"
        strSQL = strSQL & "B2CPayType = " & lB2CPayType & ","


        strSQL = strSQL & "CurrOpSiteNo='" & G_objService.SB_FormatSQLString(strCurrOpSiteNo) & "',"
        strSQL = strSQL & "CurrInDate ='" & Format(dtCurrInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CurrInPsn='" & G_objService.SB_FormatSQLString(strCurrInPsn) & "',"
        strSQL = strSQL & "CurrOutDate ='" & Format(dtCurrOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CurrOutPsn='" & G_objService.SB_FormatSQLString(strCurrOutPsn) & "',"

        strSQL = strSQL & "B2CSite1='" & G_objService.SB_FormatSQLString(strB2CSite1) & "',"
        strSQL = strSQL & "B2CInSiteTime1 ='" & Format(dtB2CInSiteTime1, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn1='" & G_objService.SB_FormatSQLString(strB2CInSitePsn1) & "',"
        strSQL = strSQL & "B2COutSiteTime1 ='" & Format(dtB2COutSiteTime1, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn1='" & G_objService.SB_FormatSQLString(strB2COutSitePsn1) & "',"

        strSQL = strSQL & "B2CSite2='" & G_objService.SB_FormatSQLString(strB2CSite2) & "',"
        strSQL = strSQL & "B2CInSiteTime2 ='" & Format(dtB2CInSiteTime2, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn2='" & G_objService.SB_FormatSQLString(strB2CInSitePsn2) & "',"
        strSQL = strSQL & "B2COutSiteTime2 ='" & Format(dtB2COutSiteTime2, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn2='" & G_objService.SB_FormatSQLString(strB2COutSitePsn2) & "',"


        strSQL = strSQL & "B2CSite3='" & G_objService.SB_FormatSQLString(strB2CSite3) & "',"
        strSQL = strSQL & "B2CInSiteTime3 ='" & Format(dtB2CInSiteTime3, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn3='" & G_objService.SB_FormatSQLString(strB2CInSitePsn3) & "',"
        strSQL = strSQL & "B2COutSiteTime3 ='" & Format(dtB2COutSiteTime3, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn3='" & G_objService.SB_FormatSQLString(strB2COutSitePsn3) & "',"


        strSQL = strSQL & "B2CSite4='" & G_objService.SB_FormatSQLString(strB2CSite4) & "',"
        strSQL = strSQL & "B2CInSiteTime4 ='" & Format(dtB2CInSiteTime4, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn4='" & G_objService.SB_FormatSQLString(strB2CInSitePsn4) & "',"
        strSQL = strSQL & "B2COutSiteTime4 ='" & Format(dtB2COutSiteTime4, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn4='" & G_objService.SB_FormatSQLString(strB2COutSitePsn4) & "',"


        strSQL = strSQL & "B2CSite5 = '" & G_objService.SB_FormatSQLString(strB2CSite5) & "',"
        strSQL = strSQL & "B2CInSiteTime5 ='" & Format(dtB2CInSiteTime5, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn5 = '" & G_objService.SB_FormatSQLString(strB2CInSitePsn5) & "',"
        strSQL = strSQL & "B2COutSiteTime5 ='" & Format(dtB2COutSiteTime5, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn5 = '" & G_objService.SB_FormatSQLString(strB2COutSitePsn5) & "',"

        strSQL = strSQL & "B2CSite6 = '" & G_objService.SB_FormatSQLString(strB2CSite6) & "',"
        strSQL = strSQL & "B2CInSiteTime6 ='" & Format(dtB2CInSiteTime6, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CInSitePsn6 = '" & G_objService.SB_FormatSQLString(strB2CInSitePsn6) & "',"
        strSQL = strSQL & "B2COutSiteTime6 ='" & Format(dtB2COutSiteTime6, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2COutSitePsn6 = '" & G_objService.SB_FormatSQLString(strB2COutSitePsn6) & "',"


        strSQL = strSQL & "MakeingDate ='" & Format(dtMakeingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakeingPerson = '" & G_objService.SB_FormatSQLString(strMakeingPerson) & "',"
        strSQL = strSQL & "DepartmentNo= '" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"

        strSQL = strSQL & "B2CSignPsn = '" & G_objService.SB_FormatSQLString(strB2CSignPsn) & "',"
        strSQL = strSQL & "B2CSignDate ='" & Format(dtB2CSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CSignStatus = " & lB2CSignStatus & ","

        strSQL = strSQL & "B2CExpressNo = '" & G_objService.SB_FormatSQLString(strB2CExpressNo) & "',"
        strSQL = strSQL & "B2CToPhone = '" & G_objService.SB_FormatSQLString(strB2CToPhone) & "',"
        strSQL = strSQL & "B2CFromPhone = '" & G_objService.SB_FormatSQLString(strB2CFromPhone) & "',"

        strSQL = strSQL & "B2CServiceNote = '" & G_objService.SB_FormatSQLString(strB2CServiceNote) & "',"
        strSQL = strSQL & "B2CToSiteNo = '" & G_objService.SB_FormatSQLString(strB2CToSiteNo) & "',"
        strSQL = strSQL & "B2CDistributePsn = '" & G_objService.SB_FormatSQLString(strB2CDistributePsn) & "',"
        strSQL = strSQL & "B2CDistributeDate ='" & Format(dtB2CDistributeDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "B2CSignNote = '" & G_objService.SB_FormatSQLString(strB2CSignNote) & "',"
        strSQL = strSQL & "B2CAirCarrierCode = '" & G_objService.SB_FormatSQLString(strB2CAirCarrierCode) & "',"
        strSQL = strSQL & "B2CPayMethod = " & lB2CPayMethod & ","
        strSQL = strSQL & "B2CInnerType=" & lB2CInnerType & ","
        strSQL = strSQL & "B2CReachDate='" & Format(dtB2CReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "B2CSiteStatus=" & lB2CSiteStatus & ","


        strSQL = strSQL & "ReturnStatus=" & lReturnStatus & ","
        strSQL = strSQL & "SitePayFlag=" & lSitePayFlag & ","
        strSQL = strSQL & "SitePaySite= '" & G_objService.SB_FormatSQLString(strSitePaySite) & "',"
        strSQL = strSQL & "SitePayDate='" & Format(dtSitePayDate, "yyyy-MM-dd HH:mm:ss") & "',"


        strSQL = strSQL & "CourierPayFlag=" & lCourierPayFlag & ","
        strSQL = strSQL & "CourierPayPsn= '" & G_objService.SB_FormatSQLString(strCourierPayPsn) & "',"
        strSQL = strSQL & "CourierPayDate='" & Format(dtCourierPayDate, "yyyy-MM-dd HH:mm:ss") & "',"


        strSQL = strSQL & "ReturnReson=" & lReturnReson & ","
        strSQL = strSQL & "ReturnNote= '" & G_objService.SB_FormatSQLString(strReturnNote) & "',"

        strSQL = strSQL & "FeeRecvTotal=" & cFeeRecvTotal & ","
        strSQL = strSQL & "FeeCostTotal=" & cFeeCostTotal & ","
        strSQL = strSQL & "FeeExchRate=" & cFeeExchRate & ","
        strSQL = strSQL & "FeeProfitTotal=" & cFeeProfitTotal & ","


        strSQL = strSQL & "FeeRecv1Amount=" & cFeeRecv1Amount & ","
        strSQL = strSQL & "FeeRecv2Amount=" & cFeeRecv2Amount & ","
        strSQL = strSQL & "FeeRecv3Amount=" & cFeeRecv3Amount & ","
        strSQL = strSQL & "FeeRecv4Amount=" & cFeeRecv4Amount & ","
        strSQL = strSQL & "FeeRecv5Amount=" & cFeeRecv5Amount & ","

        strSQL = strSQL & "FeeCost1Amount=" & cFeeCost1Amount & ","
        strSQL = strSQL & "FeeCost2Amount=" & cFeeCost2Amount & ","
        strSQL = strSQL & "FeeCost3Amount=" & cFeeCost3Amount & ","
        strSQL = strSQL & "FeeCost4Amount=" & cFeeCost4Amount & ","
        strSQL = strSQL & "FeeCost5Amount=" & cFeeCost5Amount & ","

        strSQL = strSQL & "BarCode='" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strSQL = strSQL & "PlatformNo='" & G_objService.SB_FormatSQLString(strPlatformNo) & "',"
        strSQL = strSQL & "UrgenType=" & lUrgenType & ","
        strSQL = strSQL & "PreSendDate='" & Format(dtPreSendDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "BookingDate='" & Format(dtBookingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ExpressCorpNo='" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strSQL = strSQL & "NomiExpressCorpNo='" & G_objService.SB_FormatSQLString(strNomiExpressCorpNo) & "',"

        strSQL = strSQL & "B2CFromProvinceNo='" & G_objService.SB_FormatSQLString(strB2CFromProvinceNo) & "',"
        strSQL = strSQL & "B2CFromCityNo='" & G_objService.SB_FormatSQLString(strB2CFromCityNo) & "',"
        strSQL = strSQL & "B2CFromAreaNo='" & G_objService.SB_FormatSQLString(strB2CFromAreaNo) & "',"
        strSQL = strSQL & "B2CFromVillageNo='" & G_objService.SB_FormatSQLString(strB2CFromVillageNo) & "',"

        strSQL = strSQL & "B2CToProvinceNo='" & G_objService.SB_FormatSQLString(strB2CToProvinceNo) & "',"
        strSQL = strSQL & "B2CToCityNo='" & G_objService.SB_FormatSQLString(strB2CToCityNo) & "',"
        strSQL = strSQL & "B2CToAreaNo='" & G_objService.SB_FormatSQLString(strB2CToAreaNo) & "',"
        strSQL = strSQL & "B2CToVillageNo='" & G_objService.SB_FormatSQLString(strB2CToVillageNo) & "',"


        strSQL = strSQL & "DutyCorpNo='" & G_objService.SB_FormatSQLString(strDutyCorpNo) & "',"
        strSQL = strSQL & "DutyPersonNo='" & G_objService.SB_FormatSQLString(strDutyPersonNo) & "',"
        strSQL = strSQL & "CartLocateCode='" & G_objService.SB_FormatSQLString(strCartLocateCode) & "',"

        strSQL = strSQL & "B2CSaleNo='" & G_objService.SB_FormatSQLString(strB2CSaleNo) & "',"
        strSQL = strSQL & "InvoType=" & lInvoType & ","
        strSQL = strSQL & "InvoHeader='" & G_objService.SB_FormatSQLString(strInvoHeader) & "',"
        strSQL = strSQL & "OrderIdx=" & lOrderIdx & ","

        strSQL = strSQL & "ImpResultNote='" & G_objService.SB_FormatSQLString(strImpResultNote) & "',"
        strSQL = strSQL & "ImpResultType=" & lImpResultType & ","

        strSQL = strSQL & "B2CFeeID=" & lB2CFeeID & ","
        ' The last assignment has no trailing comma, so the SET list ends directly before the
        ' WHERE clause.
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWarehouseNo) & "'"

        ' Only the row whose ExpressID equals this object's key is changed.
        strSQL = strSQL & " Where ExpressID=" & lExpressID

        GetUpdateSQL = strSQL
    End Function

    '功能：获取插入数据库SQL语句
    '返回：SQL语句
    '修改：Feb 06, 2006 增加交货情况
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        ' Column names and values are two separate lists that match by position. A column added to
        ' one list must be added at the same place in the other.
        strSQL = "Insert Into B2CExpress ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "ShopID,"
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "B2CCustomerNo,"
        strSQL = strSQL & "B2CBarCode,"
        strSQL = strSQL & "B2CType,"
        strSQL = strSQL & "B2CStatus,"
        strSQL = strSQL & "B2CNote,"
        strSQL = strSQL & "BuyerCode,"
        strSQL = strSQL & "BuyerName,"
        strSQL = strSQL & "BuyerTel,"
        strSQL = strSQL & "BuyerEmail,"
        strSQL = strSQL & "BuyerAddress,"
        strSQL = strSQL & "BuyerPaperType,"
        strSQL = strSQL & "BuyerPaperCode,"
        strSQL = strSQL & "B2CFromPsn,"
        strSQL = strSQL & "B2CFromAddr,"
        strSQL = strSQL & "B2CFromCompany,"
        strSQL = strSQL & "B2CFromZIP,"
        strSQL = strSQL & "B2CFromMobile,"
        strSQL = strSQL & "B2CFromDate,"
        strSQL = strSQL & "B2CToPsn,"
        strSQL = strSQL & "B2CToAddr,"
        strSQL = strSQL & "B2CToCompany,"
        strSQL = strSQL & "B2CToZIP,"
        strSQL = strSQL & "B2CToMobile,"
        strSQL = strSQL & "B2CToDate,"
        strSQL = strSQL & "B2CStockType,"
        strSQL = strSQL & "B2CStockName,"
        strSQL = strSQL & "B2CStockQty,"
        strSQL = strSQL & "B2CStockWt,"
        strSQL = strSQL & "B2CStockVol,"
        strSQL = strSQL & "B2CStockNote,"
        strSQL = strSQL & "B2CTraceCode,"
        strSQL = strSQL & "B2CDistributeType,"
        strSQL = strSQL & "B2CDistributeNote,"
        strSQL = strSQL & "B2CPayType,"
        strSQL = strSQL & "CurrOpSiteNo,"
        strSQL = strSQL & "CurrInDate,"
        strSQL = strSQL & "CurrInPsn,"
        strSQL = strSQL & "CurrOutDate,"
        strSQL = strSQL & "CurrOutPsn,"

        strSQL = strSQL & "B2CSite1,"
        strSQL = strSQL & "B2CInSiteTime1,"
        strSQL = strSQL & "B2CInSitePsn1,"
        strSQL = strSQL & "B2COutSiteTime1,"
        strSQL = strSQL & "B2COutSitePsn1,"

        strSQL = strSQL & "B2CSite2,"
        strSQL = strSQL & "B2CInSiteTime2,"
        strSQL = strSQL & "B2CInSitePsn2,"
        strSQL = strSQL & "B2COutSiteTime2,"
        strSQL = strSQL & "B2COutSitePsn2,"

        strSQL = strSQL & "B2CSite3,"
        strSQL = strSQL & "B2CInSiteTime3,"
        strSQL = strSQL & "B2CInSitePsn3,"
        strSQL = strSQL & "B2COutSiteTime3,"
        strSQL = strSQL & "B2COutSitePsn3,"

        strSQL = strSQL & "B2CSite4,"
        strSQL = strSQL & "B2CInSiteTime4,"
        strSQL = strSQL & "B2CInSitePsn4,"
        strSQL = strSQL & "B2COutSiteTime4,"
        strSQL = strSQL & "B2COutSitePsn4,"

        strSQL = strSQL & "B2CSite5,"
        strSQL = strSQL & "B2CInSiteTime5,"
        strSQL = strSQL & "B2CInSitePsn5,"
        strSQL = strSQL & "B2COutSiteTime5,"
        strSQL = strSQL & "B2COutSitePsn5,"

        strSQL = strSQL & "B2CSite6,"
        strSQL = strSQL & "B2CInSiteTime6,"
        strSQL = strSQL & "B2CInSitePsn6,"
        strSQL = strSQL & "B2COutSiteTime6,"
        strSQL = strSQL & "B2COutSitePsn6,"

        strSQL = strSQL & "MakeingDate,"
        strSQL = strSQL & "MakeingPerson,"

        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "B2CSignPsn,"
        strSQL = strSQL & "B2CSignDate,"
        strSQL = strSQL & "B2CSignStatus,"
        strSQL = strSQL & "B2CExpressNo,"
        strSQL = strSQL & "B2CToPhone,"
        strSQL = strSQL & "B2CFromPhone,"
        strSQL = strSQL & "B2CServiceNote,"
        strSQL = strSQL & "B2CToSiteNo,"
        strSQL = strSQL & "B2CDistributePsn,"
        strSQL = strSQL & "B2CDistributeDate,"
        strSQL = strSQL & "B2CSignNote,"
        strSQL = strSQL & "B2CAirCarrierCode,"
        strSQL = strSQL & "B2CPayMethod,"
        strSQL = strSQL & "B2CInnerType,"
        strSQL = strSQL & "B2CReachDate,"
        strSQL = strSQL & "B2CSiteStatus,"

        strSQL = strSQL & "ReturnStatus,"
        strSQL = strSQL & "SitePayFlag,"
        strSQL = strSQL & "SitePaySite,"
        strSQL = strSQL & "SitePayDate,"

        strSQL = strSQL & "CourierPayFlag,"
        strSQL = strSQL & "CourierPayPsn,"
        strSQL = strSQL & "CourierPayDate,"

        strSQL = strSQL & "ReturnReson,"
        strSQL = strSQL & "ReturnNote,"

        strSQL = strSQL & "FeeRecvTotal,"
        strSQL = strSQL & "FeeCostTotal,"
        strSQL = strSQL & "FeeExchRate,"
        strSQL = strSQL & "FeeProfitTotal,"

        strSQL = strSQL & "FeeRecv1Amount,"
        strSQL = strSQL & "FeeRecv2Amount,"
        strSQL = strSQL & "FeeRecv3Amount,"
        strSQL = strSQL & "FeeRecv4Amount,"
        strSQL = strSQL & "FeeRecv5Amount,"

        strSQL = strSQL & "FeeCost1Amount,"
        strSQL = strSQL & "FeeCost2Amount,"
        strSQL = strSQL & "FeeCost3Amount,"
        strSQL = strSQL & "FeeCost4Amount,"
        strSQL = strSQL & "FeeCost5Amount,"

        strSQL = strSQL & "BarCode,"
        strSQL = strSQL & "PlatformNo,"
        strSQL = strSQL & "UrgenType,"
        strSQL = strSQL & "PreSendDate,"
        strSQL = strSQL & "BookingDate,"
        strSQL = strSQL & "ExpressCorpNo,"
        strSQL = strSQL & "NomiExpressCorpNo,"

        strSQL = strSQL & "B2CFromProvinceNo,"
        strSQL = strSQL & "B2CFromCityNo,"
        strSQL = strSQL & "B2CFromAreaNo,"
        strSQL = strSQL & "B2CFromVillageNo,"

        strSQL = strSQL & "B2CToProvinceNo,"
        strSQL = strSQL & "B2CToCityNo,"
        strSQL = strSQL & "B2CToAreaNo,"
        strSQL = strSQL & "B2CToVillageNo,"

        strSQL = strSQL & "DutyCorpNo,"
        strSQL = strSQL & "DutyPersonNo,"
        strSQL = strSQL & "CartLocateCode,"

        strSQL = strSQL & "B2CSaleNo,"

        strSQL = strSQL & "InvoType,"
        strSQL = strSQL & "InvoHeader,"
        strSQL = strSQL & "OrderIdx,"

        strSQL = strSQL & "ImpResultNote,"
        strSQL = strSQL & "ImpResultType,"

        strSQL = strSQL & "B2CFeeID,"
        ' The last column and the last value carry no trailing comma.
        strSQL = strSQL & "WareHouseNo"

        strSQL = strSQL & ") Values("

        ' ExpressID is absent from both lists, so the key comes from the database and SaveToDB
        ' reads it back through DB_GetInsertID.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lShopID & ","
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CBarCode) & "',"
        strSQL = strSQL & lB2CType & ","
        strSQL = strSQL & lB2CStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerAddress) & "',"
        strSQL = strSQL & lBuyerPaperType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyerPaperCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromPsn) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromCompany) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromZIP) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromMobile) & "',"
        strSQL = strSQL & "'" & Format(dtB2CFromDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToPsn) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToAddr) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToCompany) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToZIP) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToMobile) & "',"
        strSQL = strSQL & "'" & Format(dtB2CToDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lB2CStockType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CStockName) & "',"
        strSQL = strSQL & cB2CStockQty & ","
        strSQL = strSQL & cB2CStockWt & ","
        strSQL = strSQL & cB2CStockVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CStockNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CTraceCode) & "',"
        strSQL = strSQL & lB2CDistributeType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CDistributeNote) & "',"
        strSQL = strSQL & lB2CPayType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCurrOpSiteNo) & "',"
        strSQL = strSQL & "'" & Format(dtCurrInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCurrInPsn) & "',"
        strSQL = strSQL & "'" & Format(dtCurrOutDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCurrOutPsn) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite1) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime1, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn1) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime1, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn1) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite2) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime2, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn2) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime2, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn2) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite3) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime3, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn3) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime3, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn3) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite4) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime4, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn4) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime4, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn4) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite5) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime5, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn5) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime5, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn5) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSite6) & "',"
        strSQL = strSQL & "'" & Format(dtB2CInSiteTime6, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CInSitePsn6) & "',"
        strSQL = strSQL & "'" & Format(dtB2COutSiteTime6, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2COutSitePsn6) & "',"

        strSQL = strSQL & "'" & Format(dtMakeingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakeingPerson) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSignPsn) & "',"
        strSQL = strSQL & "'" & Format(dtB2CSignDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lB2CSignStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CExpressNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToPhone) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromPhone) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CServiceNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToSiteNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CDistributePsn) & "',"
        strSQL = strSQL & "'" & Format(dtB2CDistributeDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSignNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CAirCarrierCode) & "',"
        strSQL = strSQL & lB2CPayMethod & ","
        strSQL = strSQL & lB2CInnerType & ","
        strSQL = strSQL & "'" & Format(dtB2CReachDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lB2CSiteStatus & ","

        strSQL = strSQL & lReturnStatus & ","
        strSQL = strSQL & lSitePayFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSitePaySite) & "',"
        strSQL = strSQL & "'" & Format(dtSitePayDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & lCourierPayFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCourierPayPsn) & "',"
        strSQL = strSQL & "'" & Format(dtCourierPayDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & lReturnReson & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReturnNote) & "',"

        ' These are the totals and profit that SaveToDB recomputed just before building this
        ' statement.
        strSQL = strSQL & cFeeRecvTotal & ","
        strSQL = strSQL & cFeeCostTotal & ","
        strSQL = strSQL & cFeeExchRate & ","
        strSQL = strSQL & cFeeProfitTotal & ","
        strSQL = strSQL & cFeeRecv1Amount & ","
        strSQL = strSQL & cFeeRecv2Amount & ","
        strSQL = strSQL & cFeeRecv3Amount & ","
        strSQL = strSQL & cFeeRecv4Amount & ","
        strSQL = strSQL & cFeeRecv5Amount & ","

        strSQL = strSQL & cFeeCost1Amount & ","
        strSQL = strSQL & cFeeCost2Amount & ","
        strSQL = strSQL & cFeeCost3Amount & ","
        strSQL = strSQL & cFeeCost4Amount & ","
        strSQL = strSQL & cFeeCost5Amount & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPlatformNo) & "',"
        strSQL = strSQL & lUrgenType & ","

        strSQL = strSQL & "'" & Format(dtPreSendDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & Format(dtBookingDate, "yyyy-MM-dd HH:mm:ss") & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strExpressCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strNomiExpressCorpNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CFromVillageNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToCityNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToAreaNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CToVillageNo) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyCorpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDutyPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCartLocateCode) & "',"

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strB2CSaleNo) & "',"

        strSQL = strSQL & lInvoType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHeader) & "',"
        strSQL = strSQL & lOrderIdx & ","

        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strImpResultNote) & "',"
        strSQL = strSQL & lImpResultType & ","

        strSQL = strSQL & lB2CFeeID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWarehouseNo) & "'"

        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function


    '功能：清空数据
    '返回：无
    ' Clear Data bug: Delete did not reset lObjectStatus to NEW_Obj
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resets to New_Obj, so the next SaveToDB after a clear inserts a new row instead of
        ' updating.
        lObjStatus = SysConst.SysObjStatusConstants.New_Obj

        ' Link IDs use -1 for "none". The checks elsewhere test for values above 0, so 0 also
        ' reads as unlinked.
        lExpressID = -1
        lShopID = -1
        lOrderBillID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        lInMainID = -1
        ' Strings become "" rather than Nothing, so the .Length checks in SaveToDB and
        ' GetSysFlowNo work on a cleared object.
        strB2CCustomerNo = ""
        strB2CBarCode = ""
        ' Codes and flags reset to 0; a B2CStatus of 0 is still a status Delete accepts.
        lB2CType = 0
        lB2CStatus = 0
        strB2CNote = ""
        strB2CFromPsn = ""
        strB2CFromAddr = ""
        strB2CFromCompany = ""
        strB2CFromZIP = ""
        strB2CFromMobile = ""
        ' 1/1/1900 marks an unset date. SaveToDB replaces it only for BookingDate and MakeingDate;
        ' other unset dates are saved as 1900-01-01 00:00:00.
        dtB2CFromDate = #1/1/1900#
        strB2CToPsn = ""
        strB2CToAddr = ""
        strB2CToCompany = ""
        strB2CToZIP = ""
        strB2CToMobile = ""
        dtB2CToDate = #1/1/1900#
        lB2CStockType = 0
        strB2CStockName = ""
        cB2CStockQty = 0
        cB2CStockWt = 0
        cB2CStockVol = 0
        strB2CStockNote = ""
        strB2CTraceCode = ""
        lB2CDistributeType = 0
        strB2CDistributeNote = ""
        lB2CPayType = 0

        strCurrOpSiteNo = ""
        dtCurrInDate = #1/1/1900#
        strCurrInPsn = ""
        dtCurrOutDate = #1/1/1900#
        strCurrOutPsn = ""


        strB2CSite1 = ""
        dtB2CInSiteTime1 = #1/1/1900#
        strB2CInSitePsn1 = ""
        dtB2COutSiteTime1 = #1/1/1900#
        strB2COutSitePsn1 = ""


        strB2CSite2 = ""
        dtB2CInSiteTime2 = #1/1/1900#
        strB2CInSitePsn2 = ""
        dtB2COutSiteTime2 = #1/1/1900#
        strB2COutSitePsn2 = ""

        strB2CSite3 = ""
        dtB2CInSiteTime3 = #1/1/1900#
        strB2CInSitePsn3 = ""
        dtB2COutSiteTime3 = #1/1/1900#
        strB2COutSitePsn3 = ""

        strB2CSite4 = ""
        dtB2CInSiteTime4 = #1/1/1900#
        strB2CInSitePsn4 = ""
        dtB2COutSiteTime4 = #1/1/1900#
        strB2COutSitePsn4 = ""

        strB2CSite5 = ""
        dtB2CInSiteTime5 = #1/1/1900#
        strB2CInSitePsn5 = ""
        dtB2COutSiteTime5 = #1/1/1900#
        strB2COutSitePsn5 = ""

        strB2CSite6 = ""
        dtB2CInSiteTime6 = #1/1/1900#
        strB2CInSitePsn6 = ""
        dtB2COutSiteTime6 = #1/1/1900#
        strB2COutSitePsn6 = ""


        dtMakeingDate = #1/1/1900#
        strMakeingPerson = ""


        strDepartmentNo = ""

        strB2CSignPsn = ""
        dtB2CSignDate = #1/1/1900#
        lB2CSignStatus = 0
        strB2CExpressNo = ""
        strB2CToPhone = ""
        strB2CFromPhone = ""
        strB2CServiceNote = ""
        strB2CToSiteNo = ""
        strB2CDistributePsn = ""
        dtB2CDistributeDate = #1/1/1900#
        strB2CSignNote = ""
        strB2CAirCarrierCode = ""
        lB2CPayMethod = 0
        lB2CInnerType = 0
        dtB2CReachDate = #1/1/1900#
        lB2CSiteStatus = 0


        lReturnStatus = 0
        lSitePayFlag = 0
        strSitePaySite = ""
        dtSitePayDate = #1/1/1900#

        lCourierPayFlag = 0
        strCourierPayPsn = ""
        dtCourierPayDate = #1/1/1900#

        lReturnReson = 0
        strReturnNote = ""


        strBarCode = ""
        strPlatformNo = ""
        lUrgenType = 0
        ' Assigned to the field, so clearing never passes through the PreSendDate setter.
        dtPreSendDate = #1/1/1900#
        dtBookingDate = #1/1/1900#

        strExpressCorpNo = ""
        strNomiExpressCorpNo = ""

        strB2CFromProvinceNo = ""
        strB2CFromCityNo = ""
        strB2CFromAreaNo = ""
        strB2CFromVillageNo = ""
        strB2CToProvinceNo = ""
        strB2CToCityNo = ""
        strB2CToAreaNo = ""
        strB2CToVillageNo = ""

        strDutyCorpNo = ""
        strDutyPersonNo = ""
        strCartLocateCode = ""

        strB2CSaleNo = ""
        lInvoType = 0
        strInvoHeader = ""
        lOrderIdx = 0
        lImpResultType = 0
        strImpResultNote = ""
        ' B2CFeeID resets to -1 like the link IDs, while OrderIdx and ImpResultType reset to 0.
        lB2CFeeID = -1
        strWarehouseNo = ""

        strBuyerCode = ""
        strBuyerName = ""
        strBuyerTel = ""
        strBuyerEmail = ""
        strBuyerAddress = ""
        lBuyerPaperType = 0
        strBuyerPaperCode = ""

        ' With every amount at 0, a cleared object saves with totals and profit of 0.
        cFeeRecvTotal = 0
        cFeeCostTotal = 0
        cFeeExchRate = 0
        cFeeProfitTotal = 0
        cFeeRecv1Amount = 0
        cFeeRecv2Amount = 0
        cFeeRecv3Amount = 0
        cFeeRecv4Amount = 0
        cFeeRecv5Amount = 0
        cFeeCost1Amount = 0
        cFeeCost2Amount = 0
        cFeeCost3Amount = 0
        cFeeCost4Amount = 0
        cFeeCost5Amount = 0
    End Sub


    '功能：设置为新对象
    Private Sub SetDefaultNew()
        ' The constructor calls this, so every instance starts as an empty New_Obj.
        ClearData()
    End Sub

    '对象状态变化
    Private Sub ChangeObjStatus()

        ' A new object stays New_Obj so it is still inserted after edits; Object_Deleted is left
        ' as is.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.New_Obj

            Case SysConst.SysObjStatusConstants.Object_Changed

            Case SysConst.SysObjStatusConstants.Object_In_DB
                ' This is the only transition made here. Moving back to Object_In_DB is left to
                ' SaveToDB and the loaders.
                lObjStatus = SysConst.SysObjStatusConstants.Object_Changed


            Case SysConst.SysObjStatusConstants.Object_Deleted

        End Select
    End Sub


    '功能：获取顺序单号
    Private Sub GetSysFlowNo()
        ' A number is assigned from the flow-number sequence only when B2CExpressNo is empty.
        If Me.strB2CExpressNo.Length = 0 Then strB2CExpressNo = G_objService.FL_GenerateFlowNo(7002, "")
    End Sub

    '快件出库流程
    Public Function MakeWMSOut(ByVal lMyExpressID As Integer) As Boolean
        ' A separate instance builds the picking list, so this object's fields stay as they are.
        ' MaketToOutPreMain leaves the new plan ID in that instance's OutPreMainID.
        Dim objB2CExpress As New B2CExpress
        objB2CExpress.SetService(G_objService)

        Dim objOutPreMain As New WMSOutPreMain
        objOutPreMain.SetService(G_objService)

        ' This local shadows the field of the same name, so this object's own OutPreMainID is not
        ' changed.
        Dim lOutPreMainID As Integer
        Dim strSQL As String

        ' The single ID is passed as a one-item list, so the plan built holds only this order.
        If objB2CExpress.MaketToOutPreMain(CStr(lMyExpressID)) Then
            lOutPreMainID = objB2CExpress.OutPreMainID
            ' Automatic allocation must succeed before the outbound document is made. On failure
            ' the allocation is cancelled, but the plan and the order's OutPreMainID are kept.
            If objOutPreMain.MakeAllocateAuto(0, lOutPreMainID, "", "") Then

                ' Only the plan ID is passed; the new document's ID is read back from
                ' objOutPreMain afterwards.
                If objOutPreMain.MakeToOutMain(lOutPreMainID) Then
                    ' OutMainID is written straight to the table; neither this object nor
                    ' objB2CExpress is updated.
                    strSQL = "Update B2CExpress Set OutMainID=" & objOutPreMain.OutMainID & " Where ExpressID=" & lMyExpressID
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                    Return True
                Else
                    strErrorMsg = objOutPreMain.ErrorMessage
                    ' Failure paths leave with the function's default False.
                    Exit Function
                End If
            Else
                strErrorMsg = objOutPreMain.ErrorMessage
                objOutPreMain.MakeAllocateCancel(lOutPreMainID)
                Exit Function
            End If
        Else
            ' MaketToOutPreMain records its errors in the helper instance, so the message is
            ' copied from there.
            strErrorMsg = objB2CExpress.ErrorMessage
            Exit Function
        End If
    End Function

    '功能：取消出库流程
    Public Function MakeWMSOutCancel(ByVal lMyExpressID As Integer) As Boolean
        Dim objB2CExpress As New B2CExpress
        objB2CExpress.SetService(G_objService)

        Dim objOutPreMain As New WMSOutPreMain
        objOutPreMain.SetService(G_objService)

        Dim objOutMain As New WMSOutMain
        objOutMain.SetService(G_objService)

        Dim lOutPreMainID As Integer
        Dim lOutMainID As Integer
        Dim strSQL As String
        Dim rsMy As Recordset

        ' The IDs are read fresh from the table instead of from this object's fields.
        strSQL = "Select OutPreMainID,OutMainID From B2CExpress Where ExpressID=" & lMyExpressID
        ' Reads the stored links so that the cancel works for any order ID, whatever this object
        ' holds.
        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)

        If rsMy.EOF = False Then
            lOutPreMainID = G_objService.SB_MyVal(rsMy.Fields("OutPreMainID").Value)
            lOutMainID = G_objService.SB_MyVal(rsMy.Fields("OutMainID").Value)

            ' Both links must be below 0 to refuse: OutPreMainID 0 with OutMainID -1 passes this
            ' check, runs neither delete below and still returns True.
            If lOutPreMainID < 0 And lOutMainID < 0 Then
                strErrorMsg = "未出库，不可取消!"
                Return False
            Else
                ' The outbound document is removed before the plan it came from. Each link is
                ' reset to -1 only when its own delete succeeds.
                If lOutMainID > 0 Then
                    If objOutMain.Delete(lOutMainID, "") Then
                        strSQL = "Update B2CExpress Set OutMainID=-1 Where ExpressID=" & lMyExpressID
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                    End If
                End If

                ' The plan delete is tried even when the outbound document delete above did not
                ' succeed.
                If lOutPreMainID > 0 Then
                    If objOutPreMain.Delete(lOutPreMainID) Then
                        strSQL = "Update B2CExpress Set OutPreMainID=-1 Where ExpressID=" & lMyExpressID
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                    End If
                End If

                ' Returns True once the row is found, whatever the two deletes returned. IDs still
                ' above 0 in the table show which delete did not go through.
                Return True
            End If
        Else
            strErrorMsg = "未找到B2C订单!"
            Exit Function
        End If
    End Function

    '使用库存快递单号: 取订单快递公司(ExpressCorpNo)最早一个未用的库存单号(B2CExprStkCode)作为快递单号B2CBarCode
    Public Function MakeUseStkCode(ByVal lMyExpressID As Integer) As Boolean
        Dim rsMy As Recordset
        Dim strMyCorpNo As String
        Dim lStkCodeID As Integer
        Dim strStkBarCode As String

        Try
            ' The ? markers in this statement line up, in order, with the values passed after it.
            rsMy = SubParaSQL(G_objService, "Select ExpressCorpNo From B2CExpress Where ExpressID=?", lMyExpressID)
            If rsMy.EOF = True Then
                strErrorMsg = "未找到B2C订单!"
                Return False
            End If
            strMyCorpNo = G_objService.SB_MyTrim(rsMy.Fields("ExpressCorpNo").Value)

            ' Of the unused codes for the order's corp number, the lowest StkCodeID is taken.
            rsMy = SubParaSQL(G_objService, "Select Top 1 StkCodeID,StkBarCode From B2CExprStkCode Where UseFlag=0 And ExpressCorpNo=? Order By StkCodeID", strMyCorpNo)
            If rsMy.EOF = True Then
                strErrorMsg = "订单" & lMyExpressID & ":快递公司[" & strMyCorpNo & "]没有可用的库存单号!"
                Return False
            End If
            lStkCodeID = G_objService.SB_MyVal(rsMy.Fields("StkCodeID").Value)
            strStkBarCode = G_objService.SB_MyTrim(rsMy.Fields("StkBarCode").Value)

            ' Marks the code used, recording the order and the current database time, before the
            ' order itself is updated.
            SubParaSQL(G_objService, "Update B2CExprStkCode Set UseFlag=1,ExpressID=?,UseDate=GetDate() Where StkCodeID=?", lMyExpressID, lStkCodeID)
            ' Written straight to the table; a B2CExpress object loaded earlier keeps its old
            ' B2CBarCode.
            SubParaSQL(G_objService, "Update B2CExpress Set B2CBarCode=? Where ExpressID=?", strStkBarCode, lMyExpressID)
            Return True
        Catch ex As Exception
            strErrorMsg = ex.Message
            Return False
        End Try
    End Function

    '生成拣货单:不生成收件，不生成配货，但处理“快件”状态
    ' Oct 09, 2006
    Public Function MaketAddExpress(ByVal lMyOutPreMainID As Integer, ByVal bAdd As Boolean, ByVal strB2CIDs As String) As Boolean
        Dim i As Integer
        Dim strAttSQL As String
        Dim rsMy As Recordset
        Dim strSQL As String
        Dim lAllocateDay As Integer
        Dim lCancelDay As Integer
        Dim objOutPreMain As WMSOutPreMain
        Dim objOutPreItem As WMSOutPreItem

        ' bAdd True attaches the listed orders to an existing plan and rebuilds its items. False
        ' detaches them and reduces the combined items by their quantities.
        If strB2CIDs.Length = 0 Then
            strErrorMsg = "订单ID参数不能为空!"
            Return False
        End If

        objOutPreMain = New WMSOutPreMain
        objOutPreMain.SetService(G_objService)

        ' The plan must load; otherwise its own message is appended to a fixed prefix at the end.
        If objOutPreMain.LoadFromDB(lMyOutPreMainID) Then
            ' Nothing can be added or removed once the plan has an outbound document.
            If objOutPreMain.OutMainID > 0 Then
                Me.strErrorMsg = "出库计划已经出库，不可添加移除订单!"
                Exit Function
            End If

            strAttSQL = ""
            ' Builds an OR filter from the comma list, and each item passes through SB_MyVal and
            ' CInt before it reaches the SQL. "12,15" gives " OR B2CExpress.ExpressID=12 OR
            ' B2CExpress.ExpressID=15".
            For i = 1 To G_objService.SB_SeperateGetCount(strB2CIDs, ",")
                strAttSQL = strAttSQL & " OR B2CExpress.ExpressID=" & CStr(CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strB2CIDs, i, ","))))
            Next

            If strAttSQL.Length > 0 Then
                ' Dropping the first three characters removes the leading " OR", giving " And (
                ' B2CExpress.ExpressID=12 OR B2CExpress.ExpressID=15)".
                strAttSQL = " And (" & Right(strAttSQL, strAttSQL.Length - 3) & ")"
            End If

            rsMy = New ADODB.Recordset
            ' The listed orders are read first so that every check can run before anything is
            ' written.
            strSQL = "Select ExpressID,OutPreMainID,B2CExpress.WareHouseNo,B2CCustomerNo,B2CExpress.DepartmentNo From B2CExpress"
            strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

            G_objService.DB_GetRecordSet(rsMy, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

            If bAdd Then
                Do Until rsMy.EOF
                    ' Any listed order already on a plan stops the whole add before anything is
                    ' written.
                    If G_objService.SB_MyVal(rsMy.Fields("OutPreMainID").Value) > 0 Then
                        Me.strErrorMsg = "存在已生成拣货单的订单,不可重复生成!"
                        Exit Function
                    End If
                    ' Orders are compared with this object's WareHouseNo, not with the plan's
                    ' warehouse.
                    If strWarehouseNo <> G_objService.SB_MyTrim(rsMy.Fields("WareHouseNo").Value) Then
                        Me.strErrorMsg = "拣货单必须是相同仓库的订单!"
                        Exit Function
                    End If

                    rsMy.MoveNext()
                Loop

                lAllocateDay = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21204))
                If lAllocateDay = 0 Then lAllocateDay = 10

                ' Only orders still unassigned (OutPreMainID -1) are attached.
                strSQL = "Update B2CExpress Set OutPreMainID=" & CStr(lMyOutPreMainID) & " Where OutPreMainID=-1"
                strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' All items of the plan are deleted first and then rebuilt from every order now on
                ' it. Earlier orders are re-added together with the new ones instead of being
                ' doubled.
                strSQL = "Delete WMSOutPreItem Where OutPreMainID=" & CStr(lMyOutPreMainID)
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' Copies each order's items under the plan; MakeCombineItem then merges them and
                ' CheckTotal refreshes the plan totals.
                SubMakeOutPreItems(lMyOutPreMainID, " And B2CExpress.OutPreMainID=" & CStr(lMyOutPreMainID))

                objOutPreMain.MakeCombineItem(lMyOutPreMainID)
                objOutPreMain.CheckTotal(lMyOutPreMainID)
                ' Unlike the remove branch, this branch writes no log entries.
                Return True
            Else
                Do Until rsMy.EOF
                    ' Every listed order must be on some plan; the update below detaches only
                    ' those on this plan.
                    If G_objService.SB_MyVal(rsMy.Fields("OutPreMainID").Value) < 1 Then
                        Me.strErrorMsg = "存在未生成拣货单的订单,不可操作!"
                        Exit Function
                    End If
                    rsMy.MoveNext()
                Loop

                lCancelDay = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21205))
                If lCancelDay = 0 Then lCancelDay = 10


                ' For each cargo number, sums the quantities of the selected orders' own items. It
                ' pairs that sum with this plan's combined item for the same cargo.
                strSQL = "Select WMSOutPreItem.OutPreItemCargoNo,SUM(WMSOutPreItem.OutPreItemQty) AS TotalQty,RealOutPreItem.OutPreItemID,RealOutPreItem.OutPreItemQty,RealOutPreItem.ReadyItemQty From WMSOutPreItem,B2CExpress,WMSOutPreItem AS RealOutPreItem Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID"
                ' An order item whose cargo number has no combined item on this plan finds no
                ' partner here, so it is left out of both the check and the reduction.
                strSQL = strSQL & " And RealOutPreItem.OutPreItemCargoNo=WMSOutPreItem.OutPreItemCargoNo"
                strSQL = strSQL & " And RealOutPreItem.OutPreMainID=" & lMyOutPreMainID
                ' Limiting to orders on this plan means listed orders that sit on another plan add
                ' nothing to the sums.
                strSQL = strSQL & " And B2CExpress.OutPreMainID=" & lMyOutPreMainID
                strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
                strSQL = strSQL & " Group by WMSOutPreItem.OutPreItemCargoNo,RealOutPreItem.OutPreItemID,RealOutPreItem.OutPreItemQty,RealOutPreItem.ReadyItemQty"
                rsMy = New ADODB.Recordset
                G_objService.DB_GetRecordSet(rsMy, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

                Do Until rsMy.EOF
                    ' Removal may not exceed what is still unallocated. A combined quantity of 10
                    ' with 4 ready allows at most 6 to be removed. The check runs before any
                    ' write, so a failure leaves the plan and the orders unchanged.
                    If G_objService.SB_MyVal(rsMy.Fields("TotalQty").Value) > G_objService.SB_MyVal(rsMy.Fields("OutPreItemQty").Value) - G_objService.SB_MyVal(rsMy.Fields("ReadyItemQty").Value) Then
                        Me.strErrorMsg = "移除件数不能大于未配货件数!"
                        Exit Function
                    End If
                    rsMy.MoveNext()
                Loop

                ' Detached orders get OutPreMainID -1, and B2CStatus takes the value read from the
                ' setting above (10 when that is 0). The filter on this plan's ID leaves orders on
                ' other plans untouched.
                strSQL = "Update B2CExpress Set B2CStatus=" & lCancelDay & ",OutPreMainID=-1 Where OutPreMainID=" & lMyOutPreMainID
                strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
                ' The order update runs after the sums were fetched into rsMy, so detaching the
                ' orders does not change the rows used for the reduction below.
                G_objService.DB_ExecUpdateSQL(strSQL, False)


                objOutPreItem = New WMSOutPreItem
                objOutPreItem.SetService(G_objService)

                ' The static cursor opened for this recordset allows rereading the checked rows,
                ' here to reduce the combined items.
                rsMy.MoveFirst()
                Do Until rsMy.EOF
                    ' A combined item that fails to load is skipped without a message.
                    If objOutPreItem.LoadFromDB(CInt(G_objService.SB_MyVal(rsMy.Fields("OutPreItemID").Value))) Then
                        ' Example: a combined quantity of 10 with 4 ready, reduced by 6, leaves 4;
                        ' since ready is still 4 the item is saved, not deleted.
                        objOutPreItem.OutPreItemQty = objOutPreItem.OutPreItemQty - G_objService.SB_MyVal(rsMy.Fields("TotalQty").Value)
                        ' A combined item is deleted only when both its quantity and its ready
                        ' quantity reach 0. Otherwise it is saved with the reduced quantity.
                        If objOutPreItem.OutPreItemQty = 0 And objOutPreItem.ReadyItemQty = 0 Then
                            objOutPreItem.Delete(CInt(G_objService.SB_MyVal(rsMy.Fields("OutPreItemID").Value)))
                        Else
                            objOutPreItem.SaveToDB()
                        End If
                    End If
                    rsMy.MoveNext()
                Loop


                objOutPreMain.CheckTotal(lMyOutPreMainID)

                ' One log entry is written per listed ID, including IDs that matched no order.
                For i = 1 To G_objService.SB_SeperateGetCount(strB2CIDs, ",")
                    ' Each entry names the plan by its flow number and carries the plan's ID and
                    ' order bill ID.
                    G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, "从合并拣货单移除(" & objOutPreMain.OutPreMainFlowNo & ")", CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strB2CIDs, i, ","))), objOutPreMain.OutPreMainID, objOutPreMain.OrderBillID)
                Next
                Return True
            End If

        Else
            strErrorMsg = "OutPreMain数据装载错误!" & objOutPreMain.ErrorMessage
            Exit Function
        End If
    End Function

    '订单生成拣货单
    Public Function MaketToOutPreMain(ByVal strB2CIDs As String) As Boolean
        Dim i As Integer
        Dim strAttSQL As String
        Dim rsMy As Recordset
        Dim strSQL As String
        Dim lAllocateDay As Integer
        Dim objOutPreMain As WMSOutPreMain

        ' These locals shadow the fields of the same name, so reading and checking the orders
        ' never changes this object's customer, warehouse or department.
        Dim strB2CCustomerNo As String
        Dim strWarehouseNo As String
        Dim strDepartmentNo As String
        Dim strClientSQL As String

        Dim lB2CID As Integer

        If strB2CIDs.Length = 0 Then
            strErrorMsg = "ID参数不能为空!"
            Return False
        End If

        strAttSQL = ""
        For i = 1 To G_objService.SB_SeperateGetCount(strB2CIDs, ",")
            strAttSQL = strAttSQL & " OR B2CExpress.ExpressID=" & CStr(CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strB2CIDs, i, ","))))
        Next

        If strAttSQL.Length > 0 Then
            strAttSQL = " And (" & Right(strAttSQL, strAttSQL.Length - 3) & ")"
        End If

        ' Starting values, replaced from the first row when the query returns one.
        strB2CCustomerNo = "google"
        strWarehouseNo = "google"
        strDepartmentNo = "google"
        strSQL = "Select ExpressID,OutPreMainID,B2CExpress.WareHouseNo,B2CCustomerNo,B2CExpress.DepartmentNo From B2CExpress"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        rsMy = New ADODB.Recordset
        G_objService.DB_GetRecordSet(rsMy, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        ' The first row sets the customer, warehouse and department for the plan. An empty
        ' customer stops the run; an empty warehouse falls back to a login parameter and stops if
        ' still empty. An empty department falls back to another login parameter.
        If rsMy.EOF = False Then
            strB2CCustomerNo = G_objService.SB_MyTrim(rsMy.Fields("B2CCustomerNo").Value)
            If strB2CCustomerNo.Length = 0 Then
                Me.strErrorMsg = "委托客户不能为空，不操作!"
                Exit Function
            End If

            strWarehouseNo = G_objService.SB_MyTrim(rsMy.Fields("WareHouseNo").Value)
            If strWarehouseNo.Length = 0 Then strWarehouseNo = G_objService.LG_GetParaStr(110)

            If strWarehouseNo.Length = 0 Then
                Me.strErrorMsg = "操作仓库不能为空，不操作!"
                Exit Function
            End If

            strDepartmentNo = G_objService.SB_MyTrim(rsMy.Fields("DepartmentNo").Value)
            If strDepartmentNo.Length = 0 Then strDepartmentNo = G_objService.LG_GetParaStr(100)
        End If

        ' Every selected order must be unassigned and share the first row's customer and
        ' warehouse; department is not compared. No write happens before these checks pass.
        Do Until rsMy.EOF
            ' The loop starts again on the first row, because reading it above did not move the
            ' cursor.
            If G_objService.SB_MyVal(rsMy.Fields("OutPreMainID").Value) > 0 Then
                strErrorMsg = "存在已生成拣货单的订单,不可重复生成!"
                Return False
            End If
            If strB2CCustomerNo <> G_objService.SB_MyTrim(rsMy.Fields("B2CCustomerNo").Value) Then
                strErrorMsg = "拣货单必须是相同客户的订单!"
                Return False
            End If
            If strWarehouseNo <> G_objService.SB_MyTrim(rsMy.Fields("WareHouseNo").Value) Then
                strErrorMsg = "拣货单必须是相同仓库的订单!"
                Return False
            End If
            rsMy.MoveNext()
        Loop

        ' With this setting at 1, one short order refuses the whole batch.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21202)) = 1 Then
            If SubCheckMaterialStk(strAttSQL) = False Then Return False
        End If

        ' With it at 2, short orders are dropped from the filter and the rest go ahead. The plan
        ' is refused only when every order is short.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21202)) = 2 Then
            ' From here the filter holds only the orders with enough stock, and every later step
            ' uses it.
            strAttSQL = SubGetFullStkExprSQL(strB2CIDs, strAttSQL)
            If strAttSQL.Length = 0 Then
                strErrorMsg = "所有订单库存不足，不可合并拣货!"
                Exit Function
            End If
        End If

        objOutPreMain = New WMSOutPreMain

        objOutPreMain.SetService(G_objService)

        Try

            ' Built from Now: 14:05 on the 7th of March gives "合并拣货0307_1405". It is stored as the
            ' plan's CustomerCode and passed to the order bill.
            strClientSQL = "合并拣货" & Format(Now, "MMdd_HHmm")

            ' Login parameter 101, the same fallback SaveToDB uses for MakeingPerson.
            objOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
            objOutPreMain.MakingDate = Now
            objOutPreMain.OutPreMainDate = Now
            objOutPreMain.OrderOutDate = Now
            objOutPreMain.MaxBillCount = 0
            ' BillCount is the number of IDs passed in, including any dropped for stock.
            objOutPreMain.BillCount = G_objService.SB_SeperateGetCount(strB2CIDs, ",")
            objOutPreMain.WareHouseNo = strWarehouseNo
            objOutPreMain.PreOutCustomerNo = strB2CCustomerNo
            objOutPreMain.DepartmentNo = strDepartmentNo
            ' The 6 here matches the 6 passed to SubMakeOrderBill below.
            objOutPreMain.OutPreMainType = 6
            objOutPreMain.CustomerCode = strClientSQL
            ' The order bill is created before the plan is saved, and its ID is stored on the
            ' plan.
            objOutPreMain.OrderBillID = SubMakeOrderBill(G_objService, Fennoza.AWWMSMain.SysConst.SysOBLInnerType.OBL_Manual_Combine, 6, strWarehouseNo, strB2CCustomerNo, objOutPreMain.OutPreMainCode, strClientSQL)
            objOutPreMain.WMSInnerType = 10
            If objOutPreMain.SaveToDB() Then
                ' Kept in this instance's OutPreMainID, where MakeWMSOut reads it back.
                lOutPreMainID = objOutPreMain.OutPreMainID
                lAllocateDay = G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21204))
                If lAllocateDay = 0 Then lAllocateDay = 10
                ' The OutPreMainID=-1 filter skips orders claimed by another plan after the checks
                ' above. B2CStatus gets the value read from the allocation setting, or 10 when
                ' that is 0.
                strSQL = "Update B2CExpress Set OPDateWMS=GetDate(),B2CStatus=" & lAllocateDay & ",OutPreMainID=" & objOutPreMain.OutPreMainID & " Where OutPreMainID=-1"
                strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
                G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' Combined items are built only after the orders carry the new plan ID, since the
                ' grouping query selects by that ID.
                SubMakeOutPreItemsNew(objOutPreMain.OutPreMainID, strAttSQL)

                ' strClientSQL is reused as the log text from here on.
                strClientSQL = "生成仓库拣货单(" & objOutPreMain.OutPreMainFlowNo & ")"

                strSQL = ""

                ' B2CFeeID receives the order's position in the input ID list: "12,15,9" gives 1,
                ' 2 and 3. The full input list is used, so in the stock mode that drops short
                ' orders those orders are still numbered and logged.
                For i = 1 To G_objService.SB_SeperateGetCount(strB2CIDs, ",")
                    ' The text item is converted to Integer on assignment; a value that does not
                    ' convert raises into the Catch below, after the plan and the order updates
                    ' have already been written.
                    lB2CID = G_objService.SB_SeperateGetItem(strB2CIDs, i, ",")
                    ' The statements are collected and sent as one batch after the loop, while
                    ' each log entry is written inside it.
                    strSQL = strSQL & "Update B2CExpress Set B2CFeeID=" & CStr(i) & " Where ExpressID=" & lB2CID & vbCrLf
                    G_MakeLogB2C(G_objService, SysLogType.Log_B2C_Express, strClientSQL, CInt(lB2CID), objOutPreMain.OutPreMainID, -1)
                Next

                If strSQL.Length > 0 Then
                    G_objService.DB_ExecUpdateSQL(strSQL, False)
                End If

                Return True
            Else
                strErrorMsg = objOutPreMain.ErrorMessage
                Return False
            End If

        Catch enExc As Exception
            ' Statements executed before the exception stay in effect; only the message and False
            ' are returned.
            strErrorMsg = enExc.Message
            Return False
        End Try
    End Function

    '查询所有的商品
    Private Sub SubMakeOutPreItems(ByVal lOutPreMainID As Integer, ByVal strAttSQL As String)
        Dim rsMy As Recordset
        Dim strSQL As String
        Dim objItem As WMSOutPreItem
        Dim lPreOutItemID As Integer


        ' One item object is reused for every row, and each LoadFromDB replaces its contents.
        objItem = New WMSOutPreItem
        objItem.SetService(G_objService)

        ' Selects the per-order items, linked by ExpressID, of the orders matching strAttSQL.
        strSQL = "Select OutPreItemID From WMSOutPreItem,B2CExpress Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID"
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until rsMy.EOF
            lPreOutItemID = rsMy.Fields("OutPreItemID").Value
            If objItem.LoadFromDB(lPreOutItemID) Then
                ' The loaded item is marked NEW_Obj and relinked to the plan, with its order,
                ' bill, outbound and extension links set to -1. With ExpressID at -1 the copy is
                ' not picked up by per-order queries such as CheckTotal and MakeMaterialPrice.
                objItem.ObjStatus = SysConst.SysObjStatusConstants.NEW_Obj
                objItem.OutPreMainID = lOutPreMainID
                objItem.ExpressID = -1
                objItem.OrderBillID = -1
                objItem.OutItemID = -1
                objItem.OutMainID = -1
                objItem.PreOutExt1ID = -1
                objItem.PreOutExt2ID = -1
                objItem.PreOutExt3ID = -1

                objItem.SaveToDB()
            End If

            rsMy.MoveNext()
        Loop

    End Sub

    '获取B2C最后的债主
    '最后的债主就是买家所在的客户
    Private Function SubGetB2CCustomer(ByVal lB2CID As Integer) As String
        ' Follows order to order bill to order customer. An order without a matching bill returns
        ' "".
        Dim rsMy As Recordset
        Dim strSQL As String

        ' Inner joins over all three tables, so a missing bill or a missing customer row both give
        ' "".
        strSQL = "Select CustomerNo From B2CExpress,SvcOrderBill,SvcOrderCustomer Where B2CExpress.OrderBillID=SvcOrderBill.OrderBillID And SvcOrderBill.OrderCustomerID=SvcOrderCustomer.OrderCustomerID And B2CExpress.ExpressID=" & CStr(lB2CID)
        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsMy.EOF = False Then
            Return G_objService.SB_MyTrim(rsMy.Fields("CustomerNo").Value)
        Else
            Return ""
        End If
    End Function

    '收费码均价
    Public Function MakeMaterialPrice(ByVal lMyExpressID As Integer) As Boolean
        ' Prices every per-order item from the customer's price valid on BookingDate, then sets
        ' FeeRecv1Amount to the sum of item amounts. Returns False if any item had no price.
        Dim bRet As Boolean
        Dim objExpress As B2CExpress
        Dim strSQL As String
        Dim strUpdSQL As String
        Dim rsMy As Recordset
        Dim dPri As Decimal

        ' The order is loaded into a separate instance to read its customer and BookingDate; this
        ' object's fields play no part.
        objExpress = New B2CExpress
        objExpress.SetService(G_objService)

        If objExpress.LoadFromDB(lMyExpressID) = False Then
            strErrorMsg = objExpress.ErrorMessage
            Return False
        Else
            bRet = True
        End If

        strUpdSQL = ""
        ' Only the order's own items, linked by ExpressID, are priced; combined plan items have
        ' ExpressID -1 and are not selected.
        strSQL = "Select * From WMSOutPreItem Where ExpressID=" & lMyExpressID
        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until rsMy.EOF
            dPri = SubGetMaterialPrice(objExpress.B2CCustomerNo, G_objService.SB_MyTrim(rsMy.Fields("OutPreItemCargoNo").Value), objExpress.BookingDate)

            ' SubGetMaterialPrice returns -999999 when no price exists; any value above -999998
            ' counts as a price.
            If dPri > -999998 Then
                strUpdSQL = strUpdSQL & "Update WMSOutPreItem Set OutPreItemPri=" & dPri & " Where OutPreItemID=" & G_objService.SB_MyTrim(rsMy.Fields("OutPreItemID").Value) & vbCrLf
                ' Two statements per item: first the price, then the amount from the stored price
                ' times quantity, e.g. 3 × 12.50 = 37.50.
                strUpdSQL = strUpdSQL & "Update WMSOutPreItem Set OutPreItemAmount=OutPreItemPri*OutPreItemQty Where OutPreItemID=" & G_objService.SB_MyTrim(rsMy.Fields("OutPreItemID").Value) & vbCrLf
            Else
                ' Only the last missing price stays in ErrorMessage; earlier ones are overwritten.
                ' The remaining items are still priced.
                Me.strErrorMsg = "客户：" & G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTClientG, objExpress.B2CCustomerNo) & "  商品：" & G_objService.MT_GetFieldContent(SysConst.MaintainTypeConstants.MTMaterial, G_objService.SB_MyTrim(rsMy.Fields("OutPreItemCargoNo").Value)) & "  在日期" & Format(objExpress.BookingDate, "yyyy-MM-dd") & "没有匹配到分销价格!"
                bRet = False
            End If
            rsMy.MoveNext()
        Loop

        ' The batch is sent even when no item was priced and the text is empty.
        G_objService.DB_ExecUpdateSQL(strUpdSQL, False)
        ' With no items the SUM is NULL. FeeRecvTotal is not refreshed here; CheckTotal or
        ' SaveToDB recalculates it.
        strUpdSQL = "Update B2CExpress Set FeeRecv1Amount=(Select SUM(OutPreItemAmount) From WMSOutPreItem Where ExpressID=" & CStr(lMyExpressID) & ") Where ExpressID=" & CStr(lMyExpressID)
        G_objService.DB_ExecUpdateSQL(strUpdSQL, False)

        Return bRet
    End Function

    ''' <summary>
    ''' Returns the unit price of a valid, confirmed price row for this customer and material
    ''' covering dtDate, or -999999 when there is none.
    ''' </summary>
    Private Function SubGetMaterialPrice(ByVal strCustomerNo As String, ByVal strMaterialNo As String, ByVal dtDate As Date) As Decimal
        Dim rsMy As Recordset
        Dim strSQL As String

        ' Customer and material numbers are escaped with SB_FormatSQLString before being quoted.
        strSQL = "Select PriUnitPrice ,PriceMin,SaleMode  from TsMatPrice,TsMatCustomer Where MaterialNo='" & G_objService.SB_FormatSQLString(strMaterialNo) & "' And CustomerNo='" & G_objService.SB_FormatSQLString(strCustomerNo) & "'"
        strSQL = strSQL & " And TsMatPrice.TSMatCustomerID=TsMatCustomer.TSMatCustomerID"
        ' The price must cover the whole day: ValidFromDate at or before midnight of dtDate, and
        ' ValidToDate at or after 23:59:59 of it. A ValidToDate stored as midnight of dtDate does
        ' not match.
        strSQL = strSQL & " And TsMatPrice.ValidFromDate<='" & Format(dtDate, "yyyy-MM-dd") & "' And TsMatPrice.ValidToDate>='" & Format(dtDate, "yyyy-MM-dd 23:59:59") & "'"
        ' The customer link must be valid, and the price row both valid and confirmed, with each
        ' flag equal to 1.
        strSQL = strSQL & " And TsMatCustomer.ValidFlag =1 And TsMatPrice.ValidFlag =1 And TsMatPrice.ConfirmFlag=1"

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' The query has no ORDER BY, so when several valid rows overlap, which price is returned
        ' is not fixed.
        If rsMy.EOF = False Then
            Return G_objService.SB_MyVal(rsMy.Fields("PriUnitPrice").Value)
        Else
            Return -999999
        End If
    End Function

    '合计检查
    Public Sub CheckTotal(ByVal lMyExpressID As Integer)
        ' Recomputes amounts, quantity and stock note from the per-order items and writes them
        ' straight to the table. A B2CExpress object loaded earlier still holds the old values and
        ' writes them back if it is saved as Object_Changed.
        Dim strSQL As String = ""
        Dim strNote As String = ""
        Dim rsMy As Recordset
        Dim cRecvAmount As Decimal
        Dim cCostAmount As Decimal
        Dim cb2cStockQty As Decimal

        ' This is an inner join with MTMaterial, so items whose cargo number has no material row
        ' are left out of every sum.
        rsMy = G_objService.DB_ExecSelectSQL("Select OutPreItemID,OutPreItemQty,OutPreItemPri,OutPreItemAmount,OutPreItemPriCost,MaterialNameC From WMSOutPreItem,MTMaterial Where WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo And (WMSOutPreItem.ExpressID=" & lMyExpressID & ")", False)

        cRecvAmount = 0
        cCostAmount = 0
        cb2cStockQty = 0

        Do Until rsMy.EOF
            ' Example: quantity 3 at price 1.333 adds 3.999, which is stored as 4.00 after the
            ' rounding below.
            cRecvAmount = cRecvAmount + G_objService.SB_MyVal(rsMy.Fields("OutPreItemQty").Value) * G_objService.SB_MyVal(rsMy.Fields("OutPreItemPri").Value)
            ' Costs use the item's cost price: quantity 2 at a cost of 4.5 adds 9.
            cCostAmount = cCostAmount + G_objService.SB_MyVal(rsMy.Fields("OutPreItemQty").Value) * G_objService.SB_MyVal(rsMy.Fields("OutPreItemPriCost").Value)
            cb2cStockQty = cb2cStockQty + G_objService.SB_MyVal(rsMy.Fields("OutPreItemQty").Value)
            ' Each item adds a line such as "name X 3" followed by a line break, and the whole
            ' text becomes B2CStockNote.
            strNote = strNote & G_objService.SB_MyTrim(rsMy.Fields("MaterialNameC").Value) & " X " & G_objService.SB_MyTrim(rsMy.Fields("OutPreItemQty").Value) & " " & vbCrLf
            rsMy.MoveNext()
        Loop

        ' Rounding to 2 places is applied once to each sum, not to each item.
        strSQL = strSQL & "Update B2CExpress Set FeeRecv1Amount=" & System.Math.Round(cRecvAmount, 2) & ",FeeCost1Amount=" & System.Math.Round(cCostAmount, 2) & " Where B2CExpress.ExpressID=" & CStr(lMyExpressID) & vbCrLf
        ' Runs after the first statement of the same batch, so it reads the new FeeRecv1Amount and
        ' FeeCost1Amount.
        strSQL = strSQL & "Update B2CExpress Set FeeRecvTotal=FeeRecv1Amount+FeeRecv2Amount-FeeRecv3Amount+FeeRecv4Amount+FeeRecv5Amount,FeeCostTotal=FeeCost1Amount+FeeCost2Amount+FeeCost3Amount+FeeCost4Amount+FeeCost5Amount Where B2CExpress.ExpressID=" & CStr(lMyExpressID) & vbCrLf
        strSQL = strSQL & "Update B2CExpress Set B2CStockQty=" & cb2cStockQty & ",B2CStockNote='" & G_objService.SB_FormatSQLString(strNote) & "' Where B2CExpress.ExpressID=" & CStr(lMyExpressID) & vbCrLf

        ' All three statements go out in one call, in the order they were built.
        G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub

    '检查现有库存
    Private Function SubCheckMaterialStk(ByVal strAttSQL As String) As Boolean
        ' Refreshes CacuStkQty for every material, then lists the orders that have an item whose
        ' own quantity exceeds it.
        Dim strSQL As String
        Dim rsMy As Recordset

        ' Stock is inbound quantity minus quantity already sent out, over confirmed inbound
        ' documents only. Materials with no such rows get NULL, which the next statement turns
        ' into 0.
        strSQL = "Update MTMaterial Set CacuStkQty=(Select SUM(InItemQty-InItemOutQty) From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And InItemCargoNo=MTMaterial.MaterialNo)" & vbCrLf
        strSQL = strSQL & "Update MTMaterial Set CacuStkQty=0 Where CacuStkQty Is NULL"
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        strSQL = "Select Distinct B2CTraceCode From WMSOutPreItem,MTMaterial,B2CExpress Where WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo And WMSOutPreItem.ExpressID=B2CExpress.ExpressID "
        ' Each item is compared with stock on its own. Two orders that each need 6 of a stock of
        ' 10 both pass.
        strSQL = strSQL & " And OutPreItemQty>CacuStkQty "
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        strSQL = strSQL & strAttSQL
        ' Sorted by trace code, so the message lists short orders in that order.
        strSQL = strSQL & " Order By B2CTraceCode"

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)
        If rsMy.EOF = False Then
            ' ErrorMessage is replaced by one line per short trace code, joined with "<BR>".
            strErrorMsg = ""
            Do Until rsMy.EOF
                strErrorMsg = strErrorMsg & "订单" & G_objService.SB_MyTrim(rsMy.Fields("B2CTraceCode").Value) & "对应的库存不足!<BR>"
                rsMy.MoveNext()
            Loop
            Return False
        Else
            ' With no short item the result is True and ErrorMessage is left untouched.
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns a new filter holding only the IDs with enough stock, or "" when none remain.
    ''' strB2CIDs is ByVal, so the caller's list is unchanged.
    ''' </summary>
    Private Function SubGetFullStkExprSQL(ByVal strB2CIDs As String, ByVal strAttSQL As String) As String
        Dim rsMy As Recordset
        Dim i As Integer
        Dim strSQL As String
        Dim strSQL2 As String = ""
        Dim strID As String

        ' The same stock refresh as in SubCheckMaterialStk, run here so the comparison below uses
        ' current figures.
        strSQL = "Update MTMaterial Set CacuStkQty=(Select SUM(InItemQty-InItemOutQty) From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.ConfirmFlag=1 And InItemCargoNo=MTMaterial.MaterialNo)" & vbCrLf
        strSQL = strSQL & "Update MTMaterial Set CacuStkQty=0 Where CacuStkQty Is NULL"
        G_objService.DB_ExecUpdateSQL(strSQL, False)

        ' Lists the IDs of selected orders that have at least one item above the computed stock.
        strSQL = "Select Distinct B2CExpress.ExpressID From WMSOutPreItem,MTMaterial,B2CExpress Where WMSOutPreItem.OutPreItemCargoNo=MTMaterial.MaterialNo And WMSOutPreItem.ExpressID=B2CExpress.ExpressID "
        strSQL = strSQL & " And OutPreItemQty>CacuStkQty "
        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)
        strSQL = strSQL & strAttSQL
        strSQL = strSQL & " Order By B2CExpress.ExpressID"

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)
        ' Spaces are removed and the list wrapped in commas: "12, 34" becomes ",12,34,".
        strB2CIDs = "," & strB2CIDs.Replace(" ", "") & ","
        Do Until rsMy.EOF
            ' The list is wrapped in commas so that only whole IDs are removed. With "12,34,56"
            ' and 34 short, the list becomes "12,56".
            strID = "," & G_objService.SB_MyTrim(rsMy.Fields("ExpressID").Value) & ","
            ' Repeats because adjacent copies share a comma: in ",34,34," one Replace leaves
            ' ",34,", and the next pass removes it.
            Do While strB2CIDs.Contains(strID)
                strB2CIDs = strB2CIDs.Replace(strID, ",")
            Loop
            rsMy.MoveNext()
        Loop
        strB2CIDs = strB2CIDs.Trim(","c)

        If strB2CIDs.Length > 0 Then
            For i = 1 To G_objService.SB_SeperateGetCount(strB2CIDs, ",")
                ' The filter is rebuilt from the remaining IDs the same way the callers build
                ' theirs.
                strSQL2 = strSQL2 & " OR B2CExpress.ExpressID=" & CStr(CInt(G_objService.SB_MyVal(G_objService.SB_SeperateGetItem(strB2CIDs, i, ","))))
            Next

            If strSQL2.Length > 0 Then
                strSQL2 = " And (" & Right(strSQL2, strSQL2.Length - 3) & ")"
            End If

            Return strSQL2
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Builds one combined item per cargo number and match number, with the quantity summed over
    ''' all orders on the plan.
    ''' </summary>
    Private Sub SubMakeOutPreItemsNew(ByVal lOutPreMainID As Integer, ByVal strAttSQL As String)
        Dim rsMy As Recordset
        Dim strSQL As String
        Dim objItem As WMSOutPreItem

        objItem = New WMSOutPreItem
        objItem.SetService(G_objService)

        strSQL = "Select OutPreItemCargoNo,OutPreItemMatch1No,SUM(OutPreItemQty) AS TotalQty From WMSOutPreItem,B2CExpress Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID"
        strSQL = strSQL & " And (B2CExpress.OutPreMainID=" & lOutPreMainID & ")"
        strSQL = strSQL & " Group By OutPreItemCargoNo,OutPreItemMatch1No"

        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until rsMy.EOF
            ' ClearData resets the reused item before each row, so nothing carries over between
            ' combined items.
            objItem.ClearData()
            objItem.OutPreMainID = lOutPreMainID
            objItem.OutPreItemCargoNo = G_objService.SB_MyTrim(rsMy.Fields("OutPreItemCargoNo").Value)
            ' Material defaults are filled first; quantity and match number are assigned
            ' afterwards and override them.
            objItem.MakeDefFromMaterial()
            objItem.OutPreItemQty = G_objService.SB_MyVal(rsMy.Fields("TotalQty").Value)
            objItem.OutPreItemMatch1No = G_objService.SB_MyTrim(rsMy.Fields("OutPreItemMatch1No").Value)
            ' Totals are unit values times the summed quantity: a unit weight of 0.5 with quantity
            ' 12 gives 6.
            objItem.OutPreItemTolVol = objItem.OutPreItemVolumn * objItem.OutPreItemQty
            objItem.OutPreItemTolWt = objItem.OutPreItemWeight * objItem.OutPreItemQty
            objItem.SaveToDB()
            rsMy.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Builds inbound plan items for an order bill, using the same grouping as
    ''' SubMakeOutPreItemsNew.
    ''' </summary>
    Private Sub SubMakeInPreItems(ByVal lMyOrderBillID As Integer, ByVal strAttSQL As String)
        Dim rsMy As Recordset
        Dim strSQL As String
        Dim objInPreItem As WMSInPreItem

        objInPreItem = New WMSInPreItem
        objInPreItem.SetService(G_objService)

        strSQL = "Select OutPreItemCargoNo,OutPreItemMatch1No,SUM(OutPreItemQty) AS TotalQty From WMSOutPreItem,B2CExpress Where WMSOutPreItem.ExpressID=B2CExpress.ExpressID"
        ' The plan filter reads this object's own OutPreMainID field, so that field must hold the
        ' plan whose orders are to be grouped.
        strSQL = strSQL & " And (B2CExpress.OutPreMainID=" & lOutPreMainID & ")"
        strSQL = strSQL & " Group By OutPreItemCargoNo,OutPreItemMatch1No"

        strSQL = G_objService.SB_AddSQLString(strSQL, strAttSQL)

        rsMy = G_objService.DB_ExecSelectSQL(strSQL, False)

        Do Until rsMy.EOF
            objInPreItem.ClearData()
            ' Items are attached to the given order bill; no plan ID is set on them.
            objInPreItem.OrderBillID = lMyOrderBillID
            objInPreItem.InPreItemCargoNo = G_objService.SB_MyTrim(rsMy.Fields("OutPreItemCargoNo").Value)
            objInPreItem.MakeDefFromMaterial()
            objInPreItem.InPreItemQty = G_objService.SB_MyVal(rsMy.Fields("TotalQty").Value)
            objInPreItem.InPreItemMatch1No = G_objService.SB_MyTrim(rsMy.Fields("OutPreItemMatch1No").Value)
            objInPreItem.InPreItemTolVol = objInPreItem.InPreItemVolumn * objInPreItem.InPreItemQty
            objInPreItem.InPreItemTolWt = objInPreItem.InPreItemWeight * objInPreItem.InPreItemQty
            objInPreItem.SaveToDB()
            rsMy.MoveNext()
        Loop
    End Sub

    ''' <summary>
    ''' Fills B2CCargoNos with the lowest cargo number and B2CCargoCount with the total item
    ''' quantity, only where the count is still NULL. An order with no items gets NULL again and is
    ''' revisited on every call.
    ''' </summary>
    Public Sub MakeCacuCargoCount()
        Dim strSQL As String


        ' MIN gives the lowest cargo number in the database's ordering, and SUM totals the
        ' quantities of the order's items.
        strSQL = "Update B2CExpress Set B2CCargoNos=(Select MIN(OutPreItemCargoNo) From WMSOutPreItem Where ExpressID=B2CExpress.ExpressID),"
        strSQL = strSQL & "B2CCargoCount=(Select SUM(OutPreItemQty) From WMSOutPreItem Where ExpressID=B2CExpress.ExpressID) "
        strSQL = strSQL & " Where B2CCargoCount IS NULL"

        ' Covers every order in the table whose count is still NULL, not one ID.
        G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Sub

End Class
