''' <summary>
''' Holds one MTObject table row in private fields and loads, inserts, updates, copies and deletes
''' that row through the shared G_objService database helper. Each business property setter that
''' receives a different value calls ChangeObjStatus, which moves the object from SYS_OBJ_CLEAR to
''' SYS_OBJ_CHANGEED and leaves SYS_OBJ_NEW alone. SaveToDB reads that status to decide between
''' running GetInsertSQL, running GetUpdateSQL, or writing nothing. LoadFromDB fills the fields
''' through LoadDataFromDB and marks the object CLEAR, while ClearData resets every field to fixed
''' defaults and marks it NEW. The load, copy, save and delete methods report failure through a
''' False return plus the ErrorMessage text, and G_objService is only replaced by SetService when
''' the given service reports a live connection.
''' </summary>
Public Class MTObject
    Inherits CalvoBex.SysBaseCargo

    '公共属性
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text behind ErrorMessage. The error handlers append ErrorToString() to it instead of
    ''' replacing it, and ClearData never resets it, so it can keep text from earlier calls. It is
    ''' only replaced outright where a method assigns a fixed message, such as a missing connection,
    ''' a duplicate key or an empty delete key.
    ''' </summary>
    Private strErrorMsg As String   '错误信息


    '业务属性
    Private strObjectNo As String  '客户编号
    ''' <summary>
    ''' Stored upper-cased by both GetInsertSQL and GetUpdateSQL through UCase. The in-memory value
    ''' stays exactly as it was set until the row is reloaded.
    ''' </summary>
    Private strRemberCode As String  '归档编号
    Private strObjectNameC As String  '客户名称―中文
    Private strObjectNameE As String  '客户名称－英文
    ''' <summary>
    ''' ClearData sets this field and lDeleteFlag both to 1 for a fresh object. LoadDataFromDB
    ''' replaces them with the row's values through SB_MyVal.
    ''' </summary>
    Private lValidFlag As Integer  '有效标记
    Private lDeleteFlag As Integer  '删除标志
    Private lObjectType As Integer  '客户类型：0-提货客户；1-发货客户；
    Private strSalesNo As String  '销售员编号(分享，暂按有限人员读)客户分享
    Private strAgentNo As String  '代理商编号设置为空，价格一致
    Private strAddress As String  '客户地址
    Private strZipCode As String  '客户邮编
    Private strLinkMan1 As String  '联络人1
    Private strFax1 As String  '传真1
    Private strTel1 As String  '电话1
    Private strEMail1 As String  '电子邮件1
    Private strLinkMan2 As String  '联络人2
    Private strFax2 As String  '传真2
    Private strTel2 As String  '电话2
    Private strEMail2 As String  '电子邮件2
    Private strLinkMan3 As String  '联络人3
    Private strFax3 As String  '传真3
    Private strTel3 As String  '电话3
    Private strEMail3 As String  '电子邮件3
    Private strCustomCode As String  '落地管理号码
    Private strCity As String  '所在城市
    Private strCoutryNo As String  '所在国家
    Private strTaxCode As String  '纳税人号码
    Private strObjectNote As String  '备注
    ''' <summary>
    ''' ClearData fills this from G_objService.LG_GetParaStr(100) when a service is present.
    ''' GetLogString also writes it into the delete log line.
    ''' </summary>
    Private strDepartmentNo As String  '客户所属业务部门
    Private strStandarCode As String  '国标号码
    ''' <summary>
    ''' If this is still empty when SaveToDB runs, in either the NEW or the CHANGEED state, it is
    ''' filled from G_objService.LG_GetParaStr(106) before the SQL is built. That filled value is
    ''' then written to the row and also stays in memory.
    ''' </summary>
    Private strClassNo As String  '客户类型归属
    Private lSubLevel As Integer  '子层
    Private strFatherNo As String  '母公司
    Private strUSDBankName As String  '美金开户银行、账号
    Private strUSDBankCode As String  '美金银行账号
    Private strRMBBankName As String  '人名币开户银行、账号
    Private strRMBBankCode As String  '人名币银行账号
    Private strSubtractName As String  '扣减表所用名称
    Private lFreeStockDays As Integer  '免费仓储天数
    Private strFinCode As String  '会计代码
    Private lObjTypeIdx As Integer  '业务分类序号
    ''' <summary>
    ''' Loaded through SB_MyVal without the CDec wrapper that the other Decimal fields use. Both SQL
    ''' builders write it as a bare CStr number.
    ''' </summary>
    Private cDebitCount As Decimal  '欠费
    Private cDebitMin As Decimal  '最小信用额度
    Private cDebitFreeze As Decimal  '冻结金额
    Private cDebitPayTotal As Decimal  '总预存金额
    '收支管理
    Private lClassType As Integer  '客户类别：0--国内代理；1--国外代理；2--直接客户；3--无需区分
    Private strDistributeNo As String  '货物营销方向
    ''' <summary>
    ''' ClearData gives this field 3 and lBLCopyCount 4 as new-object defaults, instead of the 0
    ''' used for the other counters.
    ''' </summary>
    Private lBLOriCount As Integer  '提单个数
    Private lBLCopyCount As Integer  '提单拷贝个数
    Private lBLIssueType As Integer  '提单签发份数
    Private lAccPayType As Integer  '结算方式：0-现款现货；1-票到；2-月末结算类
    Private lGiftType As Integer  '是否赠送
    Private lPayObjType As Integer  '是否付款客户
    Private lOutPutType As Integer  '是否生产型
    Private lAccPayMonType As Integer  '账单类型：0--不出账；1--固定月；2--自然月触发
    Private lAccCutDay As Integer  '结算截止日
    Private lAccPayDay As Integer  '结算应付日
    Private strFeeSeperate As String  '费用分组
    Private lNPNetType As Integer  '净损是否算入部门损益
    Private lNPOwnType As Integer  '是否主动损益
    '销售员资料
    Private cSalesRate As Decimal  '佣金比率
    Private strSales1No As String  '二级销售员编号
    Private cSales1Rate As Decimal  '二级销售人员扣点比率
    Private strSales2No As String  '三级销售员编号
    Private cSales2Rate As Decimal  '三级销售员扣点比率
    '合同资料
    Private strContractCode As String  '合同号码
    Private dtContractDate As Date '合同起始日期
    Private strInvoHead As String  '发票抬头
    Private strLicenseCode As String  '营业执照号码
    Private strOrgCode As String  '机构代码
    Private strCheckCode As String  '审核文号
    Private lHXIssueType As Integer  '功效证签发方式：0--客户自打；1--公司代打（需要实行防伪）
    Private strWebSite As String  'Web网址
    Private strCompanyNote As String  '客户资料卡
    ''' <summary>
    ''' When this is empty on an insert, SaveToDB fills it from LG_GetParaStr(101) and stamps
    ''' dtMTMKDate with Now() at the same time. A value already present, for example one copied
    ''' through CopyFromDB, is kept together with its date.
    ''' </summary>
    Private strMTMKPersonNo As String  '生成人员编号AWCode
    Private dtMTMKDate As Date '生成时间
    ''' <summary>
    ''' Loaded from the row but never written from this field. Both SQL builders write
    ''' LG_GetParaStr(101) into the column instead, and the same holds for dtMTLastDate, which takes
    ''' SB_GetTimeNow.
    ''' </summary>
    Private strMTLastPersonNo As String  '最后修改人员编号
    Private dtMTLastDate As Date '最后修改时间
    Private strSectionNo As String  '与保存生成、最后修改关联in
    Private dtMakingDate As Date '制造时间
    Private strMakingPersonNo As String  '制造人员编号AWCode
    Private dtContractBeginDate As Date '合同结束日期 
    Private lVATNote As Integer  '是否VAT
    Private strWMSInFeeGrpNo As String  'WMS入库费用分组
    Private strWMSOutFeeGrpNo As String  'WMS出库费用分组
    Private strWMSStkFeeGrpNo As String  'WMS在库费用分组
    '新添加的 2009.10.13
    Private lOWNerType As Integer  ' 客户 OWNER 方： 0－我司 OWNER ； 1－非我司 OWNER
    Private lObjInnerType As Integer  ' 客户类别： 0－市内；1－市外；
    Private lInvoType As Integer  ' 发票形式： 0 －增值；1－普通；
    Private lTaxRateType As Integer  ' 税率设定： 0－ 0 ； 3-3 ； 6-6 ； 9- 9 ； 17-17 ；
    Private strObjProvinceNo As String  ' 所在省份
    Private strObjAreaNo As String  ' 所在地区
    Private cIncomeLevel As Decimal  ' 客户收入估值
    Private lMTAppType As Integer  ' 客户申请类别： 0－ WT 出口业务； 1－承运人融资； 2－经销商融资；
    Private strDefLocationNo As String  ' 地点：客户默认出货地点

    ''' <summary>
    ''' Starts every instance in SYS_OBJ_NEW with the ClearData defaults. If G_objService is Nothing
    ''' at this point, strDepartmentNo is not filled and keeps the String default of Nothing.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Takes the service only when DB_IsConnect is True. Otherwise it returns False and leaves the
    ''' service held in G_objService untouched. Although objSvc is ByRef, the method only reads it.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Current life-cycle state that SaveToDB branches on. Load and save methods assign lObjStatus
    ''' directly rather than going through this property.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Acts only on a real change. Setting CLEAR or CHANGEED just relabels the object; for
            ' example, setting CLEAR after edits makes the next SaveToDB return True without
            ' writing anything.
            If lObjStatus <> Value Then
                lObjStatus = Value
                ' Switching to NEW through this property wipes all fields via SetDefaultNew. To
                ' reuse loaded data as a new row, CopyFromDB is the path that keeps the data and
                ' marks it NEW. Setting NEW while the object is already NEW clears nothing.
                If lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW Then
                    SetDefaultNew()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Accumulated text from failed operations. Because it is appended to, callers see every
    ''' message collected since the last outright assignment, not just the latest failure.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Primary key used by LoadFromDB, Delete and the WHERE clause of GetUpdateSQL. On a NEW object
    ''' an empty value makes SaveToDB generate a number. On a CHANGEED object, changing it makes the
    ''' update target the row with the new number rather than renaming the loaded row.
    ''' </summary>
    Public Property ObjectNo() As String
        Get
            Return strObjectNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and "" as equal, so assigning Nothing over an
            ' empty field, or "" over Nothing, is ignored and does not mark the object changed.
            ' Every property below follows this same compare, assign and mark pattern.
            If strObjectNo <> Value Then
                strObjectNo = Value
                ' ChangeObjStatus only promotes CLEAR to CHANGEED. Editing a NEW object leaves it
                ' NEW, so its save is still an insert.
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RemberCode() As String
        Get
            Return strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Loaded from and written to its own column like the other text fields. Setting it on a loaded
    ''' object marks the row for a full update.
    ''' </summary>
    Public Property SectionNo() As String
        Get
            Return strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property ObjectNameC() As String
        Get
            Return strObjectNameC
        End Get
        Set(ByVal Value As String)
            If strObjectNameC <> Value Then
                strObjectNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectNameE() As String
        Get
            Return strObjectNameE
        End Get
        Set(ByVal Value As String)
            If strObjectNameE <> Value Then
                strObjectNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' New objects start at 1 here, set by ClearData, not 0 like most integer fields.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            Return lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DeleteFlag() As Integer
        Get
            Return lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectType() As Integer
        Get
            Return lObjectType
        End Get
        Set(ByVal Value As Integer)
            If lObjectType <> Value Then
                lObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SalesNo() As String
        Get
            Return strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AgentNo() As String
        Get
            Return strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo <> Value Then
                strAgentNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Address() As String
        Get
            Return strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress <> Value Then
                strAddress = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ZipCode() As String
        Get
            Return strZipCode
        End Get
        Set(ByVal Value As String)
            If strZipCode <> Value Then
                strZipCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinkMan1() As String
        Get
            Return strLinkMan1
        End Get
        Set(ByVal Value As String)
            If strLinkMan1 <> Value Then
                strLinkMan1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax1() As String
        Get
            Return strFax1
        End Get
        Set(ByVal Value As String)
            If strFax1 <> Value Then
                strFax1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel1() As String
        Get
            Return strTel1
        End Get
        Set(ByVal Value As String)
            If strTel1 <> Value Then
                strTel1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail1() As String
        Get
            Return strEMail1
        End Get
        Set(ByVal Value As String)
            If strEMail1 <> Value Then
                strEMail1 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinkMan2() As String
        Get
            Return strLinkMan2
        End Get
        Set(ByVal Value As String)
            If strLinkMan2 <> Value Then
                strLinkMan2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax2() As String
        Get
            Return strFax2
        End Get
        Set(ByVal Value As String)
            If strFax2 <> Value Then
                strFax2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel2() As String
        Get
            Return strTel2
        End Get
        Set(ByVal Value As String)
            If strTel2 <> Value Then
                strTel2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail2() As String
        Get
            Return strEMail2
        End Get
        Set(ByVal Value As String)
            If strEMail2 <> Value Then
                strEMail2 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LinkMan3() As String
        Get
            Return strLinkMan3
        End Get
        Set(ByVal Value As String)
            If strLinkMan3 <> Value Then
                strLinkMan3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Fax3() As String
        Get
            Return strFax3
        End Get
        Set(ByVal Value As String)
            If strFax3 <> Value Then
                strFax3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Tel3() As String
        Get
            Return strTel3
        End Get
        Set(ByVal Value As String)
            If strTel3 <> Value Then
                strTel3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EMail3() As String
        Get
            Return strEMail3
        End Get
        Set(ByVal Value As String)
            If strEMail3 <> Value Then
                strEMail3 = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomCode() As String
        Get
            Return strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode <> Value Then
                strCustomCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property City() As String
        Get
            Return strCity
        End Get
        Set(ByVal Value As String)
            If strCity <> Value Then
                strCity = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CoutryNo() As String
        Get
            Return strCoutryNo
        End Get
        Set(ByVal Value As String)
            If strCoutryNo <> Value Then
                strCoutryNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxCode() As String
        Get
            Return strTaxCode
        End Get
        Set(ByVal Value As String)
            If strTaxCode <> Value Then
                strTaxCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjectNote() As String
        Get
            Return strObjectNote
        End Get
        Set(ByVal Value As String)
            If strObjectNote <> Value Then
                strObjectNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A fresh or cleared object already carries the value from LG_GetParaStr(100) when a service
    ''' is set, so assigning the same value later is not a change.
    ''' </summary>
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

    Public Property StandarCode() As String
        Get
            Return strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Leaving this empty is allowed, because SaveToDB substitutes LG_GetParaStr(106) on both the
    ''' insert and the update path.
    ''' </summary>
    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubLevel() As Integer
        Get
            Return lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel <> Value Then
                lSubLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FatherNo() As String
        Get
            Return strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo <> Value Then
                strFatherNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDBankName() As String
        Get
            Return strUSDBankName
        End Get
        Set(ByVal Value As String)
            If strUSDBankName <> Value Then
                strUSDBankName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property USDBankCode() As String
        Get
            Return strUSDBankCode
        End Get
        Set(ByVal Value As String)
            If strUSDBankCode <> Value Then
                strUSDBankCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RMBBankName() As String
        Get
            Return strRMBBankName
        End Get
        Set(ByVal Value As String)
            If strRMBBankName <> Value Then
                strRMBBankName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property RMBBankCode() As String
        Get
            Return strRMBBankCode
        End Get
        Set(ByVal Value As String)
            If strRMBBankCode <> Value Then
                strRMBBankCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SubtractName() As String
        Get
            Return strSubtractName
        End Get
        Set(ByVal Value As String)
            If strSubtractName <> Value Then
                strSubtractName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FreeStockDays() As Integer
        Get
            Return lFreeStockDays
        End Get
        Set(ByVal Value As Integer)
            If lFreeStockDays <> Value Then
                lFreeStockDays = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinCode() As String
        Get
            Return strFinCode
        End Get
        Set(ByVal Value As String)
            If strFinCode <> Value Then
                strFinCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjTypeIdx() As Integer
        Get
            Return lObjTypeIdx
        End Get
        Set(ByVal Value As Integer)
            If lObjTypeIdx <> Value Then
                lObjTypeIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal amounts here and below are written into the SQL through CStr, which formats with the
    ''' current culture's decimal separator.
    ''' </summary>
    Public Property DebitCount() As Decimal
        Get
            Return cDebitCount
        End Get
        Set(ByVal Value As Decimal)
            If cDebitCount <> Value Then
                cDebitCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DebitMin() As Decimal
        Get
            Return cDebitMin
        End Get
        Set(ByVal Value As Decimal)
            If cDebitMin <> Value Then
                cDebitMin = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DebitFreeze() As Decimal
        Get
            Return cDebitFreeze
        End Get
        Set(ByVal Value As Decimal)
            If cDebitFreeze <> Value Then
                cDebitFreeze = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DebitPayTotal() As Decimal
        Get
            Return cDebitPayTotal
        End Get
        Set(ByVal Value As Decimal)
            If cDebitPayTotal <> Value Then
                cDebitPayTotal = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassType() As Integer
        Get
            Return lClassType
        End Get
        Set(ByVal Value As Integer)
            If lClassType <> Value Then
                lClassType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DistributeNo() As String
        Get
            Return strDistributeNo
        End Get
        Set(ByVal Value As String)
            If strDistributeNo <> Value Then
                strDistributeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 3 on a new object, while BLCopyCount defaults to 4, both set by ClearData.
    ''' </summary>
    Public Property BLOriCount() As Integer
        Get
            Return lBLOriCount
        End Get
        Set(ByVal Value As Integer)
            If lBLOriCount <> Value Then
                lBLOriCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLCopyCount() As Integer
        Get
            Return lBLCopyCount
        End Get
        Set(ByVal Value As Integer)
            If lBLCopyCount <> Value Then
                lBLCopyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BLIssueType() As Integer
        Get
            Return lBLIssueType
        End Get
        Set(ByVal Value As Integer)
            If lBLIssueType <> Value Then
                lBLIssueType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccPayType() As Integer
        Get
            Return lAccPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccPayType <> Value Then
                lAccPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property GiftType() As Integer
        Get
            Return lGiftType
        End Get
        Set(ByVal Value As Integer)
            If lGiftType <> Value Then
                lGiftType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayObjType() As Integer
        Get
            Return lPayObjType
        End Get
        Set(ByVal Value As Integer)
            If lPayObjType <> Value Then
                lPayObjType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPutType() As Integer
        Get
            Return lOutPutType
        End Get
        Set(ByVal Value As Integer)
            If lOutPutType <> Value Then
                lOutPutType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccPayMonType() As Integer
        Get
            Return lAccPayMonType
        End Get
        Set(ByVal Value As Integer)
            If lAccPayMonType <> Value Then
                lAccPayMonType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccCutDay() As Integer
        Get
            Return lAccCutDay
        End Get
        Set(ByVal Value As Integer)
            If lAccCutDay <> Value Then
                lAccCutDay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccPayDay() As Integer
        Get
            Return lAccPayDay
        End Get
        Set(ByVal Value As Integer)
            If lAccPayDay <> Value Then
                lAccPayDay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeSeperate() As String
        Get
            Return strFeeSeperate
        End Get
        Set(ByVal Value As String)
            If strFeeSeperate <> Value Then
                strFeeSeperate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NPNetType() As Integer
        Get
            Return lNPNetType
        End Get
        Set(ByVal Value As Integer)
            If lNPNetType <> Value Then
                lNPNetType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property NPOwnType() As Integer
        Get
            Return lNPOwnType
        End Get
        Set(ByVal Value As Integer)
            If lNPOwnType <> Value Then
                lNPOwnType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SalesRate() As Decimal
        Get
            Return cSalesRate
        End Get
        Set(ByVal Value As Decimal)
            If cSalesRate <> Value Then
                cSalesRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Sales1No() As String
        Get
            Return strSales1No
        End Get
        Set(ByVal Value As String)
            If strSales1No <> Value Then
                strSales1No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Sales1Rate() As Decimal
        Get
            Return cSales1Rate
        End Get
        Set(ByVal Value As Decimal)
            If cSales1Rate <> Value Then
                cSales1Rate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Sales2No() As String
        Get
            Return strSales2No
        End Get
        Set(ByVal Value As String)
            If strSales2No <> Value Then
                strSales2No = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Sales2Rate() As Decimal
        Get
            Return cSales2Rate
        End Get
        Set(ByVal Value As Decimal)
            If cSales2Rate <> Value Then
                cSales2Rate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractCode() As String
        Get
            Return strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written as text in the yyyy-MM-dd HH:mm:ss format. An untouched value is the fixed date
    ''' ClearData assigns, which is stored at midnight.
    ''' </summary>
    Public Property ContractDate() As Date
        Get
            Return dtContractDate
        End Get
        Set(ByVal Value As Date)
            If dtContractDate <> Value Then
                dtContractDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoHead() As String
        Get
            Return strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead <> Value Then
                strInvoHead = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LicenseCode() As String
        Get
            Return strLicenseCode
        End Get
        Set(ByVal Value As String)
            If strLicenseCode <> Value Then
                strLicenseCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrgCode() As String
        Get
            Return strOrgCode
        End Get
        Set(ByVal Value As String)
            If strOrgCode <> Value Then
                strOrgCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckCode() As String
        Get
            Return strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode <> Value Then
                strCheckCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HXIssueType() As Integer
        Get
            Return lHXIssueType
        End Get
        Set(ByVal Value As Integer)
            If lHXIssueType <> Value Then
                lHXIssueType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WebSite() As String
        Get
            Return strWebSite
        End Get
        Set(ByVal Value As String)
            If strWebSite <> Value Then
                strWebSite = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CompanyNote() As String
        Get
            Return strCompanyNote
        End Get
        Set(ByVal Value As String)
            If strCompanyNote <> Value Then
                strCompanyNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pre-setting this before inserting a NEW object stops SaveToDB from stamping both the creator
    ''' and MTMKDate. The date then keeps whatever it holds, the ClearData default if it was never
    ''' set.
    ''' </summary>
    Public Property MTMKPersonNo() As String
        Get
            Return strMTMKPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTMKPersonNo <> Value Then
                strMTMKPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTMKDate() As Date
        Get
            Return dtMTMKDate
        End Get
        Set(ByVal Value As Date)
            If dtMTMKDate <> Value Then
                dtMTMKDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Changing this marks the object CHANGEED, but the saved column still receives
    ''' LG_GetParaStr(101), not this value.
    ''' </summary>
    Public Property MTLastPersonNo() As String
        Get
            Return strMTLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTLastPersonNo <> Value Then
                strMTLastPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' As with MTLastPersonNo, the saved column gets SB_GetTimeNow. This field keeps its old value
    ''' in memory after a successful save until the row is reloaded.
    ''' </summary>
    Public Property MTLastDate() As Date
        Get
            Return dtMTLastDate
        End Get
        Set(ByVal Value As Date)
            If dtMTLastDate <> Value Then
                dtMTLastDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property MakingDate() As Date
        Get
            Return dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate <> Value Then
                dtMakingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            Return strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo <> Value Then
                strMakingPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ContractBeginDate() As Date
        Get
            Return dtContractBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtContractBeginDate <> Value Then
                dtContractBeginDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VATNote() As Integer
        Get
            Return lVATNote
        End Get
        Set(ByVal Value As Integer)
            If lVATNote <> Value Then
                lVATNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInFeeGrpNo() As String
        Get
            Return strWMSInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSInFeeGrpNo <> Value Then
                strWMSInFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSOutFeeGrpNo() As String
        Get
            Return strWMSOutFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSOutFeeGrpNo <> Value Then
                strWMSOutFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSStkFeeGrpNo() As String
        Get
            Return strWMSStkFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSStkFeeGrpNo <> Value Then
                strWMSStkFeeGrpNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OWNerType() As Integer
        Get
            Return lOWNerType
        End Get
        Set(ByVal Value As Integer)
            If lOWNerType <> Value Then
                lOWNerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjInnerType() As Integer
        Get
            Return lObjInnerType
        End Get
        Set(ByVal Value As Integer)
            If lObjInnerType <> Value Then
                lObjInnerType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoType() As Integer
        Get
            Return lInvoType
        End Get
        Set(ByVal Value As Integer)
            If lInvoType <> Value Then
                lInvoType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TaxRateType() As Integer
        Get
            Return lTaxRateType
        End Get
        Set(ByVal Value As Integer)
            If lTaxRateType <> Value Then
                lTaxRateType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjProvinceNo() As String
        Get
            Return strObjProvinceNo
        End Get
        Set(ByVal Value As String)
            If strObjProvinceNo <> Value Then
                strObjProvinceNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ObjAreaNo() As String
        Get
            Return strObjAreaNo
        End Get
        Set(ByVal Value As String)
            If strObjAreaNo <> Value Then
                strObjAreaNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property IncomeLevel() As Decimal
        Get
            Return cIncomeLevel
        End Get
        Set(ByVal Value As Decimal)
            If cIncomeLevel <> Value Then
                cIncomeLevel = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MTAppType() As Integer
        Get
            Return lMTAppType
        End Get
        Set(ByVal Value As Integer)
            If lMTAppType <> Value Then
                lMTAppType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Last column in both SQL builders, so any column added after it must also move the closing
    ''' comma handling in GetUpdateSQL and GetInsertSQL.
    ''' </summary>
    Public Property DefLocationNo() As String
        Get
            Return strDefLocationNo
        End Get
        Set(ByVal Value As String)
            If strDefLocationNo <> Value Then
                strDefLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '打开数据记录
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Any runtime error in this method jumps to L1, including the one raised when G_objService
        ' is Nothing, so the caller gets False instead of an exception.
        On Error GoTo L1
        Dim bResult As Boolean
        ' Falls back to the key already held, so calling with no argument reloads the current row.
        If strKey = "" Then strKey = strObjectNo
        ' With no key at all it returns at once, leaving the fields, the status and strErrorMsg
        ' untouched.
        If strKey = "" Then
            Return False
        End If

        bResult = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB never reads the ObjectNo column, so the key is copied in here.
            ' ObjectNo therefore holds the key exactly as passed by the caller.
            If LoadDataFromDB(strKey) = True Then
                strObjectNo = strKey
                bResult = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' CLEAR marks the fields as matching the row. Later setter calls make it CHANGEED, and a
        ' save with no edits writes nothing.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR
        Return bResult


' Failure path: ClearData discards any fields that LoadDataFromDB assigned before failing, and
' resets the object to NEW. It also blanks ObjectNo, so after a failed LoadFromDB("00012") the
' object holds an empty key in the NEW state.
L1:     '失败
        ClearData()
        ' Appends the current runtime error text. For a plain not-found result no runtime error is
        ' pending, so the earlier message text is what remains.
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '拷贝数据
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        ' Same key fallback and empty-key exit as LoadFromDB. Neither writes an error message for
        ' the empty case.
        If strKey = "" Then strKey = strObjectNo
        If strKey = "" Then
            Return False
        End If

        ' Shortcut when the object already holds this key unchanged from the database: it only
        ' relabels the object NEW, with no reload. An object that is CHANGEED goes through the
        ' reload below, which discards its edits.
        If strKey = strObjectNo And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
            Return True
        End If

        ' Reloads the source row, then marks it NEW so the next SaveToDB inserts instead of
        ' updating. ObjectNo still equals the source key, so CheckKeyExist would reject that
        ' insert unless the caller first sets ObjectNo to a new value, or to "" to get a generated
        ' number. The copy also keeps the source row's creator and creation date.
        If LoadFromDB(strKey) Then
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
            Return True
        End If
        ' On failure LoadFromDB has already cleared the object and appended the error text.
        Return False
    End Function

    '保存数据记录
    Public Function SaveToDB() As Boolean
        ' Any runtime error, including those raised inside CheckKeyExist, which has no handler of
        ' its own, ends at L1 with a False result.
        On Error GoTo L1
        Dim pTemp As String
        If G_objService.DB_IsConnect Then
            ' The status chooses the action: NEW inserts, CHANGEED updates the full row, CLEAR
            ' writes nothing, and any other status is an error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
                    ' Fills an empty ClassNo from LG_GetParaStr(106) before the SQL is built, so
                    ' the substituted value is saved and also stays in memory.
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    ' Only an empty key is generated. The arguments to SB_GetNextIndex restrict
                    ' its search to ObjectNo values of length 5, matching the five-character
                    ' "00001" argument it is given. A key set by the caller is used as is, apart
                    ' from upper-casing.
                    If strObjectNo.Length = 0 Then
                        strObjectNo = _
                            G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MT_DO_MTOBJECT, 0), _
                                                    G_objService.MT_GetMaintainFieldName(CalvoBex.SysConst.MaintainTypeConstants.MT_DO_MTOBJECT, 1), _
                                                    "And LEN(ObjectNo)=5", "00001")
                    End If
                    ' Stamps the creator and the creation time together, and only when no creator
                    ' is present.
                    If strMTMKPersonNo.Length = 0 Then
                        strMTMKPersonNo = G_objService.LG_GetParaStr(101)
                        dtMTMKDate = Now()
                    End If

                    '保证ObjectNo在主表中不重复
                    strObjectNo = UCase(strObjectNo)
                    ' A duplicate key returns False with an outright message and leaves the status
                    ' NEW. The generated or upper-cased ObjectNo, the filled ClassNo and the
                    ' creator stamp all stay in memory, so a retry reuses that same key instead of
                    ' generating a new one.
                    If CheckKeyExist(strObjectNo) = True Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If
                    ' Single-line If: both the message assignment and the GoTo after Then run only
                    ' when the insert fails. L1 then appends the error text, and the status stays
                    ' NEW so a later call tries the insert again.
                    pTemp = GetInsertSQL()
                    If Not G_objService.DB_ExecUpdateSQL(pTemp, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    ' After a successful insert the object matches the row, so a second SaveToDB
                    ' with no edits writes nothing.
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR
                    SaveToDB = True
                ' The update rewrites every column from memory and does not check that the row
                ' exists first. It targets the row whose ObjectNo equals the current key.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGEED
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    pTemp = GetUpdateSQL()
                    If Not G_objService.DB_ExecUpdateSQL(pTemp, False) Then strErrorMsg = "保存数据错误!" : GoTo L1
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR
                    SaveToDB = True
                ' Nothing has changed since the last load or save, so success is reported without
                ' a database call.
                Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR
                    SaveToDB = True
                ' Catches SYS_OBJ_NODEFINE and any other status value, which cannot be saved.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select


        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Exit Function returns the SaveToDB value set by the branch above, either True, or False
        ' from the duplicate-key exit.
        Exit Function

' Shared failure exit. The fixed message set just before the jump is followed by the runtime error
' text, if any.
L1:     '失败
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '删除数据记录
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        On Error GoTo L1
        ' Uses the held key when none is given, so Delete() removes the currently loaded row.
        If strKey = "" Then strKey = strObjectNo

        ' Empty key: returns False with an outright message, no runtime error text, and no change
        ' to the fields or the status.
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        Delete = False

        If G_objService.DB_IsConnect Then
            ' Loading first confirms the row exists and fills the fields that GetLogString
            ' records. If the load fails, LoadFromDB has already cleared the object, and the
            ' message below replaces its text before L1 appends the error.
            If LoadFromDB(strKey) Then
                Dim sSQL As String
                ' Deletes by the key as given, with single quotes doubled so a quote inside the
                ' key cannot end the SQL literal.
                sSQL = "Delete MTObject Where ObjectNo= '" & Replace(strKey, "'", "''") & "'"
                If G_objService.DB_ExecUpdateSQL(sSQL, False) Then
                    lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
                    Delete = True
                    ' The log line is built after the delete but before ClearData below. It reads
                    ' the loaded fields, so clearing first would log empty values.
                    G_objService.LG_WriteToLog(GetLogString, 0)
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Reached only on success. It resets the object to NEW with defaults, and the True result
        ' set above is still returned.
        ClearData()
        Exit Function

' Error exit for Delete: False, with the runtime error text added to the message.
L1:     '失败
        strErrorMsg = strErrorMsg + ErrorToString()
        Return False
    End Function

    '从数据库中读取对象信息
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' Errors while reading any column jump to L0, which closes the recordset and returns
        ' False.
        On Error GoTo L0
        Dim prs As ADODB.Recordset
        ' Reads the whole row by exact key, with single quotes in the key doubled.
        prs = G_objService.DB_ExecSelectSQL("Select * From MTObject Where ObjectNo = '" + Replace(strKey, "'", "''") + "'", False)
        ' A missing row is a plain False with no message. LoadFromDB then clears the object
        ' through its own failure path.
        If prs.EOF Then
            LoadDataFromDB = False
            prs.Close()
            Exit Function
        End If
        ' Set before the columns are read. If any read fails, L0 turns the result back to False,
        ' but the fields assigned up to that point keep their new values until LoadFromDB clears
        ' them.
        LoadDataFromDB = True
        ' Text columns pass through SB_MyTrim, numeric columns through SB_MyVal and dates through
        ' DB_MyDate. A column name missing from the result raises an ADO error and leads to L0.
        strRemberCode = G_objService.SB_MyTrim(prs.Fields("RemberCode").Value)
        strObjectNameC = G_objService.SB_MyTrim(prs.Fields("ObjectNameC").Value)
        strObjectNameE = G_objService.SB_MyTrim(prs.Fields("ObjectNameE").Value)
        lValidFlag = G_objService.SB_MyVal(prs.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(prs.Fields("DeleteFlag").Value)
        lObjectType = G_objService.SB_MyVal(prs.Fields("ObjectType").Value)
        strSalesNo = G_objService.SB_MyTrim(prs.Fields("SalesNo").Value)
        strAgentNo = G_objService.SB_MyTrim(prs.Fields("AgentNo").Value)
        strAddress = G_objService.SB_MyTrim(prs.Fields("Address").Value)
        strZipCode = G_objService.SB_MyTrim(prs.Fields("ZipCode").Value)
        strLinkMan1 = G_objService.SB_MyTrim(prs.Fields("LinkMan1").Value)
        strFax1 = G_objService.SB_MyTrim(prs.Fields("Fax1").Value)
        strTel1 = G_objService.SB_MyTrim(prs.Fields("Tel1").Value)
        strEMail1 = G_objService.SB_MyTrim(prs.Fields("EMail1").Value)
        strLinkMan2 = G_objService.SB_MyTrim(prs.Fields("LinkMan2").Value)
        strFax2 = G_objService.SB_MyTrim(prs.Fields("Fax2").Value)
        strTel2 = G_objService.SB_MyTrim(prs.Fields("Tel2").Value)
        strEMail2 = G_objService.SB_MyTrim(prs.Fields("EMail2").Value)
        strLinkMan3 = G_objService.SB_MyTrim(prs.Fields("LinkMan3").Value)
        strFax3 = G_objService.SB_MyTrim(prs.Fields("Fax3").Value)
        strTel3 = G_objService.SB_MyTrim(prs.Fields("Tel3").Value)
        strEMail3 = G_objService.SB_MyTrim(prs.Fields("EMail3").Value)
        strCustomCode = G_objService.SB_MyTrim(prs.Fields("CustomCode").Value)
        strCity = G_objService.SB_MyTrim(prs.Fields("City").Value)
        strCoutryNo = G_objService.SB_MyTrim(prs.Fields("CoutryNo").Value)
        strTaxCode = G_objService.SB_MyTrim(prs.Fields("TaxCode").Value)
        strObjectNote = G_objService.SB_MyTrim(prs.Fields("ObjectNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(prs.Fields("DepartmentNo").Value)
        strStandarCode = G_objService.SB_MyTrim(prs.Fields("StandarCode").Value)
        strClassNo = G_objService.SB_MyTrim(prs.Fields("ClassNo").Value)
        lSubLevel = G_objService.SB_MyVal(prs.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(prs.Fields("FatherNo").Value)
        strUSDBankName = G_objService.SB_MyTrim(prs.Fields("USDBankName").Value)
        strUSDBankCode = G_objService.SB_MyTrim(prs.Fields("USDBankCode").Value)
        strRMBBankName = G_objService.SB_MyTrim(prs.Fields("RMBBankName").Value)
        strRMBBankCode = G_objService.SB_MyTrim(prs.Fields("RMBBankCode").Value)
        strSubtractName = G_objService.SB_MyTrim(prs.Fields("SubtractName").Value)
        lFreeStockDays = G_objService.SB_MyVal(prs.Fields("FreeStockDays").Value)
        strFinCode = G_objService.SB_MyTrim(prs.Fields("FinCode").Value)
        lObjTypeIdx = G_objService.SB_MyVal(prs.Fields("ObjTypeIdx").Value)
        cDebitCount = G_objService.SB_MyVal(prs.Fields("DebitCount").Value)
        ' Decimal fields are wrapped in CDec, so the SB_MyVal result is converted explicitly
        ' before assignment.
        cDebitMin = CDec(G_objService.SB_MyVal(prs.Fields("DebitMin").Value))
        cDebitFreeze = CDec(G_objService.SB_MyVal(prs.Fields("DebitFreeze").Value))
        cDebitPayTotal = CDec(G_objService.SB_MyVal(prs.Fields("DebitPayTotal").Value))
        lClassType = G_objService.SB_MyVal(prs.Fields("ClassType").Value)
        strDistributeNo = G_objService.SB_MyTrim(prs.Fields("DistributeNo").Value)
        lBLOriCount = G_objService.SB_MyVal(prs.Fields("BLOriCount").Value)
        lBLCopyCount = G_objService.SB_MyVal(prs.Fields("BLCopyCount").Value)
        lBLIssueType = G_objService.SB_MyVal(prs.Fields("BLIssueType").Value)
        lAccPayType = G_objService.SB_MyVal(prs.Fields("AccPayType").Value)
        lGiftType = G_objService.SB_MyVal(prs.Fields("GiftType").Value)
        lPayObjType = G_objService.SB_MyVal(prs.Fields("PayObjType").Value)
        lOutPutType = G_objService.SB_MyVal(prs.Fields("OutPutType").Value)
        lAccPayMonType = G_objService.SB_MyVal(prs.Fields("AccPayMonType").Value)
        lAccCutDay = G_objService.SB_MyVal(prs.Fields("AccCutDay").Value)
        lAccPayDay = G_objService.SB_MyVal(prs.Fields("AccPayDay").Value)
        strFeeSeperate = G_objService.SB_MyTrim(prs.Fields("FeeSeperate").Value)
        lNPNetType = G_objService.SB_MyVal(prs.Fields("NPNetType").Value)
        lNPOwnType = G_objService.SB_MyVal(prs.Fields("NPOwnType").Value)
        cSalesRate = CDec(G_objService.SB_MyVal(prs.Fields("SalesRate").Value))
        strSales1No = G_objService.SB_MyTrim(prs.Fields("Sales1No").Value)
        cSales1Rate = CDec(G_objService.SB_MyVal(prs.Fields("Sales1Rate").Value))
        strSales2No = G_objService.SB_MyTrim(prs.Fields("Sales2No").Value)
        cSales2Rate = CDec(G_objService.SB_MyVal(prs.Fields("Sales2Rate").Value))
        strContractCode = G_objService.SB_MyTrim(prs.Fields("ContractCode").Value)
        ' Date columns go through DB_MyDate, so each date field takes whatever that helper returns
        ' for the stored value.
        dtContractDate = G_objService.DB_MyDate(prs.Fields("ContractDate").Value)
        strInvoHead = G_objService.SB_MyTrim(prs.Fields("InvoHead").Value)
        strLicenseCode = G_objService.SB_MyTrim(prs.Fields("LicenseCode").Value)
        strOrgCode = G_objService.SB_MyTrim(prs.Fields("OrgCode").Value)
        strCheckCode = G_objService.SB_MyTrim(prs.Fields("CheckCode").Value)
        lHXIssueType = G_objService.SB_MyVal(prs.Fields("HXIssueType").Value)
        strWebSite = G_objService.SB_MyTrim(prs.Fields("WebSite").Value)
        strCompanyNote = G_objService.SB_MyTrim(prs.Fields("CompanyNote").Value)
        strMTMKPersonNo = G_objService.SB_MyTrim(prs.Fields("MTMKPersonNo").Value)
        dtMTMKDate = G_objService.DB_MyDate(prs.Fields("MTMKDate").Value)
        strMTLastPersonNo = G_objService.SB_MyTrim(prs.Fields("MTLastPersonNo").Value)
        dtMTLastDate = G_objService.DB_MyDate(prs.Fields("MTLastDate").Value)
        strSectionNo = G_objService.SB_MyTrim(prs.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(prs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(prs.Fields("MakingPersonNo").Value)
        dtContractBeginDate = G_objService.DB_MyDate(prs.Fields("ContractBeginDate").Value)
        lVATNote = G_objService.SB_MyVal(prs.Fields("VATNote").Value)
        strWMSInFeeGrpNo = G_objService.SB_MyTrim(prs.Fields("WMSInFeeGrpNo").Value)
        strWMSOutFeeGrpNo = G_objService.SB_MyTrim(prs.Fields("WMSOutFeeGrpNo").Value)
        strWMSStkFeeGrpNo = G_objService.SB_MyTrim(prs.Fields("WMSStkFeeGrpNo").Value)
        lOWNerType = G_objService.SB_MyVal(prs.Fields("OWNerType").Value)
        lObjInnerType = G_objService.SB_MyVal(prs.Fields("ObjInnerType").Value)
        lInvoType = G_objService.SB_MyVal(prs.Fields("InvoType").Value)
        lTaxRateType = G_objService.SB_MyVal(prs.Fields("TaxRateType").Value)
        strObjProvinceNo = G_objService.SB_MyTrim(prs.Fields("ObjProvinceNo").Value)
        strObjAreaNo = G_objService.SB_MyTrim(prs.Fields("ObjAreaNo").Value)
        cIncomeLevel = CDec(G_objService.SB_MyVal(prs.Fields("IncomeLevel").Value))
        lMTAppType = G_objService.SB_MyVal(prs.Fields("MTAppType").Value)
        strDefLocationNo = G_objService.SB_MyTrim(prs.Fields("DefLocationNo").Value)
        ' Closes the recordset on the success path; L0 does the same on failure.
        prs.Close()

        Exit Function
L0:
        ' prs is still Nothing if DB_ExecSelectSQL itself failed, and it may already be closed, so
        ' the method closes it only when it exists and is open.
        If Not prs Is Nothing AndAlso prs.State = ADODB.ObjectStateEnum.adStateOpen Then prs.Close()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
    End Function

    '获取修改语句
    Private Function GetUpdateSQL() As String
        ' Builds an UPDATE that rewrites every column from the in-memory fields, not just the ones
        ' that changed. ObjectNo appears only in the WHERE clause.
        Dim sSQL As String
        sSQL = "Update MTObject Set "
        ' RemberCode is upper-cased on write, to match GetInsertSQL.
        sSQL = sSQL + "RemberCode='" + G_objService.SB_FormatSQLString(UCase(strRemberCode)) + "',"
        sSQL = sSQL + "ObjectNameC='" + G_objService.SB_FormatSQLString(strObjectNameC) + "',"
        sSQL = sSQL + "ObjectNameE='" + G_objService.SB_FormatSQLString(strObjectNameE) + "',"
        sSQL = sSQL + "ValidFlag=" + CStr(lValidFlag) + ","
        sSQL = sSQL + "DeleteFlag=" + CStr(lDeleteFlag) + ","
        sSQL = sSQL + "ObjectType=" + CStr(lObjectType) + ","
        ' Some text columns are escaped by doubling single quotes with Replace, others through
        ' SB_FormatSQLString. Either way, the value must not be able to end the surrounding quoted
        ' literal.
        sSQL = sSQL + "SalesNo='" + Replace(strSalesNo, "'", "''") + "',"
        sSQL = sSQL + "AgentNo='" + Replace(strAgentNo, "'", "''") + "',"
        sSQL = sSQL + "Address='" + G_objService.SB_FormatSQLString(strAddress) + "',"
        sSQL = sSQL + "ZipCode='" + G_objService.SB_FormatSQLString(strZipCode) + "',"
        sSQL = sSQL + "LinkMan1='" + G_objService.SB_FormatSQLString(strLinkMan1) + "',"
        sSQL = sSQL + "Fax1='" + G_objService.SB_FormatSQLString(strFax1) + "',"
        sSQL = sSQL + "Tel1='" + G_objService.SB_FormatSQLString(strTel1) + "',"
        sSQL = sSQL + "EMail1='" + G_objService.SB_FormatSQLString(strEMail1) + "',"
        sSQL = sSQL + "LinkMan2='" + G_objService.SB_FormatSQLString(strLinkMan2) + "',"
        sSQL = sSQL + "Fax2='" + G_objService.SB_FormatSQLString(strFax2) + "',"
        sSQL = sSQL + "Tel2='" + G_objService.SB_FormatSQLString(strTel2) + "',"
        sSQL = sSQL + "EMail2='" + G_objService.SB_FormatSQLString(strEMail2) + "',"
        sSQL = sSQL + "LinkMan3='" + G_objService.SB_FormatSQLString(strLinkMan3) + "',"
        sSQL = sSQL + "Fax3='" + G_objService.SB_FormatSQLString(strFax3) + "',"
        sSQL = sSQL + "Tel3='" + G_objService.SB_FormatSQLString(strTel3) + "',"
        sSQL = sSQL + "EMail3='" + G_objService.SB_FormatSQLString(strEMail3) + "',"
        sSQL = sSQL + "CustomCode='" + Replace(strCustomCode, "'", "''") + "',"
        sSQL = sSQL + "City='" + Replace(strCity, "'", "''") + "',"
        sSQL = sSQL + "CoutryNo='" + Replace(strCoutryNo, "'", "''") + "',"
        sSQL = sSQL + "TaxCode='" + G_objService.SB_FormatSQLString(strTaxCode) + "',"
        sSQL = sSQL + "ObjectNote='" + G_objService.SB_FormatSQLString(strObjectNote) + "',"
        sSQL = sSQL + "DepartmentNo='" + Replace(strDepartmentNo, "'", "''") + "',"
        sSQL = sSQL + "StandarCode='" + Replace(strStandarCode, "'", "''") + "',"
        sSQL = sSQL + "ClassNo='" + Replace(strClassNo, "'", "''") + "',"
        sSQL = sSQL + "SubLevel=" + CStr(lSubLevel) + ","
        sSQL = sSQL + "FatherNo='" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        sSQL = sSQL + "USDBankName='" + G_objService.SB_FormatSQLString(strUSDBankName) + "',"
        sSQL = sSQL + "USDBankCode='" + G_objService.SB_FormatSQLString(strUSDBankCode) + "',"
        sSQL = sSQL + "RMBBankName='" + G_objService.SB_FormatSQLString(strRMBBankName) + "',"
        sSQL = sSQL + "RMBBankCode='" + G_objService.SB_FormatSQLString(strRMBBankCode) + "',"
        sSQL = sSQL + "SubtractName='" + G_objService.SB_FormatSQLString(strSubtractName) + "',"
        sSQL = sSQL + "FreeStockDays=" + CStr(lFreeStockDays) + ","
        sSQL = sSQL + "FinCode='" + G_objService.SB_FormatSQLString(strFinCode) + "',"
        sSQL = sSQL + "ObjTypeIdx=" + CStr(lObjTypeIdx) + ","
        ' CStr formats with the current culture, so a Decimal of 1234.5 becomes "1234,5" where the
        ' culture uses a comma separator, and that exact text goes into the SQL.
        sSQL = sSQL + "DebitCount=" + CStr(cDebitCount) + ","
        sSQL = sSQL + "DebitMin=" + CStr(cDebitMin) + ","
        sSQL = sSQL + "DebitFreeze=" + CStr(cDebitFreeze) + ","
        sSQL = sSQL + "DebitPayTotal=" + CStr(cDebitPayTotal) + ","
        sSQL = sSQL + "ClassType=" + CStr(lClassType) + ","
        sSQL = sSQL + "DistributeNo='" + G_objService.SB_FormatSQLString(strDistributeNo) + "',"
        sSQL = sSQL + "BLOriCount=" + CStr(lBLOriCount) + ","
        sSQL = sSQL + "BLCopyCount=" + CStr(lBLCopyCount) + ","
        sSQL = sSQL + "BLIssueType=" + CStr(lBLIssueType) + ","
        sSQL = sSQL + "AccPayType=" + CStr(lAccPayType) + ","
        sSQL = sSQL + "GiftType=" + CStr(lGiftType) + ","
        sSQL = sSQL + "PayObjType=" + CStr(lPayObjType) + ","
        sSQL = sSQL + "OutPutType=" + CStr(lOutPutType) + ","
        sSQL = sSQL + "AccPayMonType=" + CStr(lAccPayMonType) + ","
        sSQL = sSQL + "AccCutDay=" + CStr(lAccCutDay) + ","
        sSQL = sSQL + "AccPayDay=" + CStr(lAccPayDay) + ","
        sSQL = sSQL + "FeeSeperate='" + G_objService.SB_FormatSQLString(strFeeSeperate) + "',"
        sSQL = sSQL + "NPNetType=" + CStr(lNPNetType) + ","
        sSQL = sSQL + "NPOwnType=" + CStr(lNPOwnType) + ","
        sSQL = sSQL + "SalesRate=" + CStr(cSalesRate) + ","
        sSQL = sSQL + "Sales1No='" + G_objService.SB_FormatSQLString(strSales1No) + "',"
        sSQL = sSQL + "Sales1Rate=" + CStr(cSales1Rate) + ","
        sSQL = sSQL + "Sales2No='" + G_objService.SB_FormatSQLString(strSales2No) + "',"
        sSQL = sSQL + "Sales2Rate=" + CStr(cSales2Rate) + ","
        sSQL = sSQL + "ContractCode='" + G_objService.SB_FormatSQLString(strContractCode) + "',"
        ' Dates are written as quoted text in the yyyy-MM-dd HH:mm:ss format.
        sSQL = sSQL + "ContractDate='" + Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "InvoHead='" + G_objService.SB_FormatSQLString(strInvoHead) + "',"
        sSQL = sSQL + "LicenseCode='" + G_objService.SB_FormatSQLString(strLicenseCode) + "',"
        sSQL = sSQL + "OrgCode='" + G_objService.SB_FormatSQLString(strOrgCode) + "',"
        sSQL = sSQL + "CheckCode='" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        sSQL = sSQL + "HXIssueType=" + CStr(lHXIssueType) + ","
        sSQL = sSQL + "WebSite='" + G_objService.SB_FormatSQLString(strWebSite) + "',"
        sSQL = sSQL + "MTMKPersonNo='" + G_objService.SB_FormatSQLString(strMTMKPersonNo) + "',"
        sSQL = sSQL + "MTMKDate='" + Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' The last-change columns always take LG_GetParaStr(101) and SB_GetTimeNow, whatever the
        ' fields hold. The LG_GetParaStr(101) value is not passed through quote escaping.
        sSQL = sSQL + "MTLastPersonNo='" + G_objService.LG_GetParaStr(101) + "',"
        sSQL = sSQL + "MTLastDate='" + G_objService.SB_GetTimeNow + "',"
        sSQL = sSQL + "CompanyNote='" + G_objService.SB_FormatSQLString(strCompanyNote) + "',"
        sSQL = sSQL + "SectionNo='" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        sSQL = sSQL + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        sSQL = sSQL + "ContractBeginDate='" + Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "VATNote=" + CStr(lVATNote) + ","
        sSQL = sSQL + "WMSInFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) + "',"
        sSQL = sSQL + "WMSOutFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) + "',"
        sSQL = sSQL + "WMSStkFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) + "',"
        sSQL = sSQL + "OWNerType=" + CStr(lOWNerType) + ","
        sSQL = sSQL + "ObjInnerType=" + CStr(lObjInnerType) + ","
        sSQL = sSQL + "InvoType=" + CStr(lInvoType) + ","
        sSQL = sSQL + "TaxRateType=" + CStr(lTaxRateType) + ","
        sSQL = sSQL + "ObjProvinceNo='" + G_objService.SB_FormatSQLString(strObjProvinceNo) + "',"
        sSQL = sSQL + "ObjAreaNo='" + G_objService.SB_FormatSQLString(strObjAreaNo) + "',"
        sSQL = sSQL + "IncomeLevel=" + CStr(cIncomeLevel) + ","
        sSQL = sSQL + "MTAppType=" + CStr(lMTAppType) + ","
        ' The final assignment has no trailing comma, because the WHERE clause follows directly.
        sSQL = sSQL + "DefLocationNo='" + G_objService.SB_FormatSQLString(strDefLocationNo) + "'"
        ' Matches the key as held in memory. Unlike the insert, the key is not upper-cased here.
        sSQL = sSQL + " Where ObjectNo='" + Replace(strObjectNo, "'", "''") + "'"
        Return sSQL
    End Function

    '获取插入语句
    Private Function GetInsertSQL() As String
        ' Builds the INSERT with a column list and a value list that match by position. Any column
        ' added to one list must be added at the same position in the other, or values land in the
        ' wrong columns.
        Dim sSQL As String
        sSQL = "Insert Into MTObject ("
        sSQL = sSQL + "ObjectNo,"
        sSQL = sSQL + "RemberCode,"
        sSQL = sSQL + "ObjectNameC,"
        sSQL = sSQL + "ObjectNameE,"
        sSQL = sSQL + "ValidFlag,"
        sSQL = sSQL + "DeleteFlag,"
        sSQL = sSQL + "ObjectType,"
        sSQL = sSQL + "SalesNo,"
        sSQL = sSQL + "AgentNo,"
        sSQL = sSQL + "Address,"
        sSQL = sSQL + "ZipCode,"
        sSQL = sSQL + "LinkMan1,"
        sSQL = sSQL + "Fax1,"
        sSQL = sSQL + "Tel1,"
        sSQL = sSQL + "EMail1,"
        sSQL = sSQL + "LinkMan2,"
        sSQL = sSQL + "Fax2,"
        sSQL = sSQL + "Tel2,"
        sSQL = sSQL + "EMail2,"
        sSQL = sSQL + "LinkMan3,"
        sSQL = sSQL + "Fax3,"
        sSQL = sSQL + "Tel3,"
        sSQL = sSQL + "EMail3,"
        sSQL = sSQL + "CustomCode,"
        sSQL = sSQL + "City,"
        sSQL = sSQL + "CoutryNo,"
        sSQL = sSQL + "TaxCode,"
        sSQL = sSQL + "ObjectNote,"
        sSQL = sSQL + "DepartmentNo,"
        sSQL = sSQL + "StandarCode,"
        sSQL = sSQL + "ClassNo,"
        sSQL = sSQL + "SubLevel,"
        sSQL = sSQL + "FatherNo,"
        sSQL = sSQL + "USDBankName,"
        sSQL = sSQL + "USDBankCode,"
        sSQL = sSQL + "RMBBankName,"
        sSQL = sSQL + "RMBBankCode,"
        sSQL = sSQL + "SubtractName,"
        sSQL = sSQL + "FreeStockDays,"
        sSQL = sSQL + "FinCode,"
        sSQL = sSQL + "ObjTypeIdx,"
        sSQL = sSQL + "DebitCount,"
        sSQL = sSQL + "DebitMin,"
        sSQL = sSQL + "DebitFreeze,"
        sSQL = sSQL + "DebitPayTotal,"
        sSQL = sSQL + "ClassType,"
        sSQL = sSQL + "DistributeNo,"
        sSQL = sSQL + "BLOriCount,"
        sSQL = sSQL + "BLCopyCount,"
        sSQL = sSQL + "BLIssueType,"
        sSQL = sSQL + "AccPayType,"
        sSQL = sSQL + "GiftType,"
        sSQL = sSQL + "PayObjType,"
        sSQL = sSQL + "OutPutType,"
        sSQL = sSQL + "AccPayMonType,"
        sSQL = sSQL + "AccCutDay,"
        sSQL = sSQL + "AccPayDay,"
        sSQL = sSQL + "FeeSeperate,"
        sSQL = sSQL + "NPNetType,"
        sSQL = sSQL + "NPOwnType,"
        sSQL = sSQL + "SalesRate,"
        sSQL = sSQL + "Sales1No,"
        sSQL = sSQL + "Sales1Rate,"
        sSQL = sSQL + "Sales2No,"
        sSQL = sSQL + "Sales2Rate,"
        sSQL = sSQL + "ContractCode,"
        sSQL = sSQL + "ContractDate,"
        sSQL = sSQL + "InvoHead,"
        sSQL = sSQL + "LicenseCode,"
        sSQL = sSQL + "OrgCode,"
        sSQL = sSQL + "CheckCode,"
        sSQL = sSQL + "HXIssueType,"
        sSQL = sSQL + "WebSite,"
        sSQL = sSQL + "MTMKPersonNo,"
        sSQL = sSQL + "MTMKDate,"
        sSQL = sSQL + "MTLastPersonNo,"
        sSQL = sSQL + "MTLastDate,"
        sSQL = sSQL + "CompanyNote,"
        sSQL = sSQL + "SectionNo,"
        sSQL = sSQL + "MakingDate,"
        sSQL = sSQL + "MakingPersonNo,"
        sSQL = sSQL + "ContractBeginDate,"
        sSQL = sSQL + "VATNote,"
        sSQL = sSQL + "WMSInFeeGrpNo,"
        sSQL = sSQL + "WMSOutFeeGrpNo,"
        sSQL = sSQL + "WMSStkFeeGrpNo,"
        sSQL = sSQL + "OWNerType,"
        sSQL = sSQL + "ObjInnerType,"
        sSQL = sSQL + "InvoType,"
        sSQL = sSQL + "TaxRateType,"
        sSQL = sSQL + "ObjProvinceNo,"
        sSQL = sSQL + "ObjAreaNo,"
        sSQL = sSQL + "IncomeLevel,"
        sSQL = sSQL + "MTAppType,"
        sSQL = sSQL + "DefLocationNo"
        ' Values start here, in the same order as the column names above.
        sSQL = sSQL + ") Values("
        ' ObjectNo is upper-cased again here. It matches what SaveToDB already upper-cased and
        ' checked with CheckKeyExist.
        sSQL = sSQL + "'" + Replace(UCase(strObjectNo), "'", "''") + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(UCase(strRemberCode)) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strObjectNameC) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strObjectNameE) + "',"
        sSQL = sSQL + "" + CStr(lValidFlag) + ","
        sSQL = sSQL + "" + CStr(lDeleteFlag) + ","
        sSQL = sSQL + "" + CStr(lObjectType) + ","
        sSQL = sSQL + "'" + Replace(strSalesNo, "'", "''") + "',"
        sSQL = sSQL + "'" + Replace(strAgentNo, "'", "''") + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strAddress) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strZipCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strLinkMan1) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFax1) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strTel1) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strEMail1) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strLinkMan2) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFax2) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strTel2) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strEMail2) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strLinkMan3) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFax3) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strTel3) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strEMail3) + "',"
        sSQL = sSQL + "'" + Replace(strCustomCode, "'", "''") + "',"
        sSQL = sSQL + "'" + Replace(strCity, "'", "''") + "',"
        sSQL = sSQL + "'" + Replace(strCoutryNo, "'", "''") + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strTaxCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strObjectNote) + "',"
        sSQL = sSQL + "'" + Replace(strDepartmentNo, "'", "''") + "',"
        sSQL = sSQL + "'" + Replace(strStandarCode, "'", "''") + "',"
        sSQL = sSQL + "'" + Replace(strClassNo, "'", "''") + "',"
        sSQL = sSQL + "" + CStr(lSubLevel) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strUSDBankName) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strUSDBankCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strRMBBankName) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strRMBBankCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strSubtractName) + "',"
        sSQL = sSQL + "" + CStr(lFreeStockDays) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFinCode) + "',"
        sSQL = sSQL + "" + CStr(lObjTypeIdx) + ","
        sSQL = sSQL + "" + CStr(cDebitCount) + ","
        sSQL = sSQL + "" + CStr(cDebitMin) + ","
        sSQL = sSQL + "" + CStr(cDebitFreeze) + ","
        sSQL = sSQL + "" + CStr(cDebitPayTotal) + ","
        sSQL = sSQL + "" + CStr(lClassType) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strDistributeNo) + "',"
        sSQL = sSQL + "" + CStr(lBLOriCount) + ","
        sSQL = sSQL + "" + CStr(lBLCopyCount) + ","
        sSQL = sSQL + "" + CStr(lBLIssueType) + ","
        sSQL = sSQL + "" + CStr(lAccPayType) + ","
        sSQL = sSQL + "" + CStr(lGiftType) + ","
        sSQL = sSQL + "" + CStr(lPayObjType) + ","
        sSQL = sSQL + "" + CStr(lOutPutType) + ","
        sSQL = sSQL + "" + CStr(lAccPayMonType) + ","
        sSQL = sSQL + "" + CStr(lAccCutDay) + ","
        sSQL = sSQL + "" + CStr(lAccPayDay) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strFeeSeperate) + "',"
        sSQL = sSQL + "" + CStr(lNPNetType) + ","
        sSQL = sSQL + "" + CStr(lNPOwnType) + ","
        sSQL = sSQL + "" + CStr(cSalesRate) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strSales1No) + "',"
        sSQL = sSQL + "" + CStr(cSales1Rate) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strSales2No) + "',"
        sSQL = sSQL + "" + CStr(cSales2Rate) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strContractCode) + "',"
        sSQL = sSQL + "'" + Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strInvoHead) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strLicenseCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strOrgCode) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        sSQL = sSQL + "" + CStr(lHXIssueType) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strWebSite) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strMTMKPersonNo) + "',"
        sSQL = sSQL + "'" + Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' As in GetUpdateSQL, the last-change columns take the parameter value and the current
        ' time, not the fields.
        sSQL = sSQL + "'" + G_objService.LG_GetParaStr(101) + "',"
        sSQL = sSQL + "'" + G_objService.SB_GetTimeNow + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strCompanyNote) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        sSQL = sSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        sSQL = sSQL + "'" + Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") + "',"
        sSQL = sSQL + "" + CStr(lVATNote) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) + "',"
        sSQL = sSQL + "" + CStr(lOWNerType) + ","
        sSQL = sSQL + "" + CStr(lObjInnerType) + ","
        sSQL = sSQL + "" + CStr(lInvoType) + ","
        sSQL = sSQL + "" + CStr(lTaxRateType) + ","
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strObjProvinceNo) + "',"
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strObjAreaNo) + "',"
        sSQL = sSQL + "" + CStr(cIncomeLevel) + ","
        sSQL = sSQL + "" + CStr(lMTAppType) + ","
        ' The last value has no trailing comma before the closing parenthesis.
        sSQL = sSQL + "'" + G_objService.SB_FormatSQLString(strDefLocationNo) + "'"
        sSQL = sSQL + ")"
        Return sSQL
    End Function

    '清除数据
    Public Sub ClearData()
        ' Resets the status to NEW first. strErrorMsg is not touched, so error text survives a
        ' clear, which the failure paths rely on.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
        strObjectNo = ""
        strRemberCode = ""
        strObjectNameC = ""
        strObjectNameE = ""
        ' ValidFlag and DeleteFlag both default to 1, unlike the other integer fields, which
        ' default to 0.
        lValidFlag = 1
        lDeleteFlag = 1
        lObjectType = 0
        strSalesNo = ""
        strAgentNo = ""
        strAddress = ""
        strZipCode = ""
        strLinkMan1 = ""
        strFax1 = ""
        strTel1 = ""
        strEMail1 = ""
        strLinkMan2 = ""
        strFax2 = ""
        strTel2 = ""
        strEMail2 = ""
        strLinkMan3 = ""
        strFax3 = ""
        strTel3 = ""
        strEMail3 = ""
        strCustomCode = ""
        strCity = ""
        strCoutryNo = ""
        strTaxCode = ""
        strObjectNote = ""

        ' DepartmentNo is refreshed from LG_GetParaStr(100) only when a service is set. Otherwise
        ' it keeps whatever it held before the clear.
        If Not G_objService Is Nothing Then
            strDepartmentNo = G_objService.LG_GetParaStr(100)
        End If

        strStandarCode = ""
        strClassNo = ""
        lSubLevel = 0
        strFatherNo = ""
        strUSDBankName = ""
        strUSDBankCode = ""
        strRMBBankName = ""
        strRMBBankCode = ""
        strSubtractName = ""
        lFreeStockDays = 0
        strFinCode = ""
        lObjTypeIdx = 0
        cDebitCount = 0
        cDebitMin = 0
        cDebitFreeze = 0
        cDebitPayTotal = 0
        lClassType = 0
        strDistributeNo = ""
        ' BLOriCount and BLCopyCount default to 3 and 4 instead of 0.
        lBLOriCount = 3
        lBLCopyCount = 4
        lBLIssueType = 0
        lAccPayType = 0
        lGiftType = 0
        lPayObjType = 0
        lOutPutType = 0
        lAccPayMonType = 0
        lAccCutDay = 0
        lAccPayDay = 0
        strFeeSeperate = ""
        lNPNetType = 0
        lNPOwnType = 0
        cSalesRate = 0
        strSales1No = ""
        cSales1Rate = 0
        strSales2No = ""
        cSales2Rate = 0
        strContractCode = ""
        ' Every date field resets to the same fixed literal, parsed by CDate. The SQL builders
        ' then write that date with a midnight time.
        dtContractDate = CDate("1900-01-01")
        strInvoHead = ""
        strLicenseCode = ""
        strOrgCode = ""
        strCheckCode = ""
        lHXIssueType = 0
        strWebSite = ""
        strCompanyNote = ""
        strMTMKPersonNo = ""
        dtMTMKDate = CDate("1900-01-01")
        strMTLastPersonNo = ""
        dtMTLastDate = CDate("1900-01-01")
        strSectionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtContractBeginDate = CDate("1900-01-01")
        lVATNote = 0
        strWMSInFeeGrpNo = ""
        strWMSOutFeeGrpNo = ""
        strWMSStkFeeGrpNo = ""
        lOWNerType = 0
        lObjInnerType = 0
        lInvoType = 0
        lTaxRateType = 0
        strObjProvinceNo = ""
        strObjAreaNo = ""
        cIncomeLevel = 0
        lMTAppType = 0
        strDefLocationNo = ""
    End Sub

    '缺省的新建状态
    Private Sub SetDefaultNew()
        ' The single reset entry used by the constructor and by the ObjStatus setter when it
        ' switches to NEW.
        ClearData()
    End Sub

    '数据已经发生改变
    Private Sub ChangeObjStatus()
        ' Trace: LoadFromDB gives CLEAR. Setting Tel1 gives CHANGEED, and setting Fax1 afterwards
        ' keeps CHANGEED. SaveToDB updates the row and returns to CLEAR. On a NEW object, edits
        ' keep the status NEW.
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NEW
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGEED
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CLEAR
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_CHANGEED
            ' NODEFINE is left unchanged by edits, and SaveToDB rejects it through its Case Else
            ' branch.
            Case CalvoBex.SysConst.SysObjStatusConstants.SYS_OBJ_NODEFINE
        End Select
    End Sub

    '检查关键码的存在性
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        ' Has no error handler, so a failing query unwinds into SaveToDB's L1 handler. Returns
        ' True when any row has exactly this ObjectNo, with single quotes doubled.
        Dim prs As ADODB.Recordset
        prs = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNo='" + Replace(strNo, "'", "''") + "'", False)
        If prs.EOF = True Then
            prs.Close()
            Return False
        Else
            prs.Close()
            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the delete log line from the loaded fields. For ObjectNo "00012", RemberCode "AB",
    ''' name "X", type 0 and both flags 1, it starts "(Delete Object) -- ObjNo:00012,AB,X|
    ''' Type=0,1,1|", followed by the sales, agent and department numbers.
    ''' </summary>
    Private Function GetLogString() As String
        Dim sLog As String
        sLog = "(Delete Object) -- ObjNo:" + strObjectNo + "," + strRemberCode + "," + strObjectNameC + "|"
        sLog = sLog + " Type=" + Trim(CStr(lObjectType)) + "," + Trim(CStr(lValidFlag)) + "," + Trim(CStr(lDeleteFlag)) + "|"
        sLog = sLog + " No=" + strSalesNo + "," + Trim(strAgentNo) + "," + strDepartmentNo + "|"
        Return sLog
    End Function


End Class
