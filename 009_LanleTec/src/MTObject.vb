' Keeps one row of the MTObject table in memory as private fields, one per column, exposed through
' properties, and moves that row to and from the database through G_objService. The shared
' lObjStatus field drives persistence: ClearData, CopyFromDB and Delete leave it STS_NEW, a
' successful load or save sets STS_LOADED, and a real change made through a data property setter
' moves a loaded object to STS_CHANGED. SaveToDB reads that status to choose between an Insert
' built by GetInsertSQL, an Update built by GetUpdateSQL and keyed on ObjectNo, or no statement at
' all. Callers first connect a service, then load, copy or fill the properties, and then save.
' Failures return False and leave their text in ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex

''' <summary>
''' Every database method here reaches the data source through G_objService, so a connected service
''' must be assigned first, for example by SetService, before LoadFromDB, CopyFromDB, SaveToDB or
''' Delete is called. Each column appears in five places that must agree: its field and property,
''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData. Leaving one out makes loads, saves or
''' defaults diverge for that column.
''' </summary>
Public Class MTObject
    Inherits SysBaseCargo
    '==================================================
    'Class Name：MTObject
    'Class Code：F0001
    'Data Table：MTObject
    'Key Fields：
    '==================================================

    '数据状态
    Private lObjStatus As SysConst.SysObjStatusConstants

    '错误信息
    Private strErrorMsg As String

    '公共接口定义
    'Property: ErrorMessage
    'Property: ObjectNo
    'Property: RemberCode
    'Property: ObjectNameC
    'Property: ObjectNameE
    'Property: ValidFlag
    'Property: DeleteFlag
    'Property: ObjectType
    'Property: SalesNo
    'Property: AgentNo
    'Property: Address
    'Property: ZipCode
    'Property: LinkMan1
    'Property: Fax1
    'Property: Tel1
    'Property: EMail1
    'Property: LinkMan2
    'Property: Fax2
    'Property: Tel2
    'Property: EMail2
    'Property: LinkMan3
    'Property: Fax3
    'Property: Tel3
    'Property: EMail3
    'Property: CustomCode
    'Property: City
    'Property: CoutryNo
    'Property: TaxCode
    'Property: ObjectNote
    'Property: DepartmentNo
    'Property: ClassNo
    'Property: SubLevel
    'Property: FatherNo
    'Property: StandarCode
    'Property: SubtractName
    'Property: USDBankName
    'Property: USDBankCode
    'Property: RMBBankName
    'Property: RMBBankCode
    'Property: FreeStockDays
    'Property: FinCode
    'Property: ObjTypeIdx
    'Property: DebitCount
    'Property: DebitPayTotal
    'Property: DebitMin
    'Property: DebitFreeze
    'Property: ClassType
    'Property: DistributeNo
    'Property: BLOriCount
    'Property: BLCopyCount
    'Property: BLIssueType
    'Property: AccPayType
    'Property: GiftType
    'Property: PayObjType
    'Property: OutPutType
    'Property: AccPayMonType
    'Property: AccCutDay
    'Property: AccPayDay
    'Property: FeeSeperate
    'Property: NPNetType
    'Property: NPOwnType
    'Property: SalesRate
    'Property: Sales1No
    'Property: Sales1Rate
    'Property: Sales2No
    'Property: Sales2Rate
    'Property: ContractCode
    'Property: ContractDate
    'Property: InvoHead
    'Property: LicenseCode
    'Property: OrgCode
    'Property: CheckCode
    'Property: HXIssueType
    'Property: WebSite
    'Property: MTMKPersonNo
    'Property: MTMKDate
    'Property: MTLastPersonNo
    'Property: MTLastDate
    'Property: CompanyNote
    'Property: SectionNo
    'Property: MakingDate
    'Property: MakingPersonNo
    'Property: ContractBeginDate
    'Property: VATNote
    'Property: WMSInFeeGrpNo
    'Property: WMSOutFeeGrpNo
    'Property: WMSStkFeeGrpNo
    'Property: OWNerType
    'Property: ObjInnerType
    'Property: InvoType
    'Property: TaxRateType
    'Property: ObjProvinceNo
    'Property: ObjAreaNo
    'Property: IncomeLevel
    'Property: MTAppType
    'Property: DefLocationNo
    'Property: ProfitCenterNo
    'Property: AffiliatedNo
    'Property: BRIVEVIOPayType
    'Property: BankType
    'Property: ObjPort
    'Property: CustomsTen
    'Property: QuarantineTen
    'Property: SocialCredit
    'Property: ManualNo
    'Property: TradeNations
    'Property: AEOCode
    'Method: LoadFromDB
    'Method: CopyFromDB
    'Method: SaveToDB
    'Method: Delete
    'Method: ClearData


    '对象初始化
    Public Sub New()
        ' Construction goes through ClearData, so a fresh object already holds the defaults: empty
        ' strings, -1 for Integer fields, 0 for Decimal fields and 1900-01-01 for dates, with
        ' status STS_NEW. Calling SaveToDB on an untouched new object would therefore try to
        ' insert a row with these defaults and an empty ObjectNo.
        SetDefaultNew()
    End Sub
    '数据服务对象联接
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        ' Only a connected service is accepted. When DB_IsConnect reports False, G_objService
        ' keeps whatever it held before and the caller gets False, so the return value has to be
        ' checked before any load or save. Passing an unconnected service does not clear an
        ' earlier working one.
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '数据状态
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ' Callers can compare this against STS_LOADED, STS_CHANGED or STS_NEW to learn whether
            ' SaveToDB will write, and whether that write will be an Update or an Insert.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            ' A direct assignment bypasses ChangeObjStatus and is taken as is. Setting STS_CHANGED
            ' on a loaded object forces the next SaveToDB to run a full Update. Setting STS_LOADED
            ' makes SaveToDB return True without writing. Any value other than NEW, CHANGED or
            ' LOADED makes SaveToDB fail with its status error.
            If lObjStatus = Value Then Exit Property
            lObjStatus = Value
        End Set
    End Property
    '错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' The handlers in LoadFromDB, SaveToDB, Delete and LoadDataFromDB append
            ' ErrorToString() to this text. It is replaced only where a literal message is
            ' assigned, and ClearData leaves it alone, so after a chain of calls it can still
            ' carry text from an earlier failure.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    'ObjectNo
    Private strObjectNo As String
    ''' <summary>
    ''' ObjectNo is the row key: LoadFromDB, CopyFromDB and Delete fall back to it when no key is
    ''' passed, GetInsertSQL writes it as the first value, and GetUpdateSQL uses it only in its
    ''' Where clause. Unlike the data setters, its setter does not call ChangeObjStatus, so
    ''' assigning a new number alone leaves a loaded object at STS_LOADED and SaveToDB writes
    ''' nothing. On a changed object, the number held at save time decides which row the Update
    ''' targets.
    ''' </summary>
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            strObjectNo = Value
        End Set
    End Property

    'RemberCode
    Private strRemberCode As String
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            ' The equality test comes before the assignment, so assigning the value already held
            ' leaves the status untouched. Only a real change reaches ChangeObjStatus, which turns
            ' STS_LOADED into STS_CHANGED. For example, loading a row and then setting RemberCode
            ' to the same text keeps STS_LOADED, and SaveToDB then returns True with no SQL. Each
            ' data property setter below repeats this pattern.
            If strRemberCode = Value Then Exit Property
            strRemberCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjectNameC
    Private strObjectNameC As String
    Public Property ObjectNameC() As String
        Get
            ObjectNameC = strObjectNameC
        End Get
        Set(ByVal Value As String)
            If strObjectNameC = Value Then Exit Property
            strObjectNameC = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjectNameE
    Private strObjectNameE As String
    Public Property ObjectNameE() As String
        Get
            ObjectNameE = strObjectNameE
        End Get
        Set(ByVal Value As String)
            If strObjectNameE = Value Then Exit Property
            strObjectNameE = Value
            ChangeObjStatus()
        End Set
    End Property

    'ValidFlag
    Private lValidFlag As Integer
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            ' ClearData resets this flag to -1, not 0. A new object whose ValidFlag was never
            ' assigned therefore inserts -1 into the ValidFlag column. DeleteFlag and ObjectType
            ' behave the same way.
            If lValidFlag = Value Then Exit Property
            lValidFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    'DeleteFlag
    Private lDeleteFlag As Integer
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag = Value Then Exit Property
            lDeleteFlag = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjectType
    Private lObjectType As Integer
    Public Property ObjectType() As Integer
        Get
            ObjectType = lObjectType
        End Get
        Set(ByVal Value As Integer)
            If lObjectType = Value Then Exit Property
            lObjectType = Value
            ChangeObjStatus()
        End Set
    End Property

    'SalesNo
    Private strSalesNo As String
    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo = Value Then Exit Property
            strSalesNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'AgentNo
    Private strAgentNo As String
    Public Property AgentNo() As String
        Get
            AgentNo = strAgentNo
        End Get
        Set(ByVal Value As String)
            If strAgentNo = Value Then Exit Property
            strAgentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'Address
    Private strAddress As String
    Public Property Address() As String
        Get
            Address = strAddress
        End Get
        Set(ByVal Value As String)
            If strAddress = Value Then Exit Property
            strAddress = Value
            ChangeObjStatus()
        End Set
    End Property

    'ZipCode
    Private strZipCode As String
    Public Property ZipCode() As String
        Get
            ZipCode = strZipCode
        End Get
        Set(ByVal Value As String)
            If strZipCode = Value Then Exit Property
            strZipCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'LinkMan1
    Private strLinkMan1 As String
    Public Property LinkMan1() As String
        Get
            LinkMan1 = strLinkMan1
        End Get
        Set(ByVal Value As String)
            If strLinkMan1 = Value Then Exit Property
            strLinkMan1 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Fax1
    Private strFax1 As String
    Public Property Fax1() As String
        Get
            Fax1 = strFax1
        End Get
        Set(ByVal Value As String)
            If strFax1 = Value Then Exit Property
            strFax1 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Tel1
    Private strTel1 As String
    Public Property Tel1() As String
        Get
            Tel1 = strTel1
        End Get
        Set(ByVal Value As String)
            If strTel1 = Value Then Exit Property
            strTel1 = Value
            ChangeObjStatus()
        End Set
    End Property

    'EMail1
    Private strEMail1 As String
    Public Property EMail1() As String
        Get
            EMail1 = strEMail1
        End Get
        Set(ByVal Value As String)
            If strEMail1 = Value Then Exit Property
            strEMail1 = Value
            ChangeObjStatus()
        End Set
    End Property

    'LinkMan2
    Private strLinkMan2 As String
    Public Property LinkMan2() As String
        Get
            LinkMan2 = strLinkMan2
        End Get
        Set(ByVal Value As String)
            If strLinkMan2 = Value Then Exit Property
            strLinkMan2 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Fax2
    Private strFax2 As String
    Public Property Fax2() As String
        Get
            Fax2 = strFax2
        End Get
        Set(ByVal Value As String)
            If strFax2 = Value Then Exit Property
            strFax2 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Tel2
    Private strTel2 As String
    Public Property Tel2() As String
        Get
            Tel2 = strTel2
        End Get
        Set(ByVal Value As String)
            If strTel2 = Value Then Exit Property
            strTel2 = Value
            ChangeObjStatus()
        End Set
    End Property

    'EMail2
    Private strEMail2 As String
    Public Property EMail2() As String
        Get
            EMail2 = strEMail2
        End Get
        Set(ByVal Value As String)
            If strEMail2 = Value Then Exit Property
            strEMail2 = Value
            ChangeObjStatus()
        End Set
    End Property

    'LinkMan3
    Private strLinkMan3 As String
    Public Property LinkMan3() As String
        Get
            LinkMan3 = strLinkMan3
        End Get
        Set(ByVal Value As String)
            If strLinkMan3 = Value Then Exit Property
            strLinkMan3 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Fax3
    Private strFax3 As String
    Public Property Fax3() As String
        Get
            Fax3 = strFax3
        End Get
        Set(ByVal Value As String)
            If strFax3 = Value Then Exit Property
            strFax3 = Value
            ChangeObjStatus()
        End Set
    End Property

    'Tel3
    Private strTel3 As String
    Public Property Tel3() As String
        Get
            Tel3 = strTel3
        End Get
        Set(ByVal Value As String)
            If strTel3 = Value Then Exit Property
            strTel3 = Value
            ChangeObjStatus()
        End Set
    End Property

    'EMail3
    Private strEMail3 As String
    Public Property EMail3() As String
        Get
            EMail3 = strEMail3
        End Get
        Set(ByVal Value As String)
            If strEMail3 = Value Then Exit Property
            strEMail3 = Value
            ChangeObjStatus()
        End Set
    End Property

    'CustomCode
    Private strCustomCode As String
    Public Property CustomCode() As String
        Get
            CustomCode = strCustomCode
        End Get
        Set(ByVal Value As String)
            If strCustomCode = Value Then Exit Property
            strCustomCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'City
    Private strCity As String
    Public Property City() As String
        Get
            City = strCity
        End Get
        Set(ByVal Value As String)
            If strCity = Value Then Exit Property
            strCity = Value
            ChangeObjStatus()
        End Set
    End Property

    'CoutryNo
    Private strCoutryNo As String
    Public Property CoutryNo() As String
        Get
            CoutryNo = strCoutryNo
        End Get
        Set(ByVal Value As String)
            If strCoutryNo = Value Then Exit Property
            strCoutryNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'TaxCode
    Private strTaxCode As String
    Public Property TaxCode() As String
        Get
            TaxCode = strTaxCode
        End Get
        Set(ByVal Value As String)
            If strTaxCode = Value Then Exit Property
            strTaxCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjectNote
    Private strObjectNote As String
    Public Property ObjectNote() As String
        Get
            ObjectNote = strObjectNote
        End Get
        Set(ByVal Value As String)
            If strObjectNote = Value Then Exit Property
            strObjectNote = Value
            ChangeObjStatus()
        End Set
    End Property

    'DepartmentNo
    Private strDepartmentNo As String
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            If strDepartmentNo = Value Then Exit Property
            strDepartmentNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'ClassNo
    Private strClassNo As String
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo = Value Then Exit Property
            strClassNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'SubLevel
    Private lSubLevel As Integer
    ''' <summary>
    ''' SubLevel is a plain Integer copied from the column by LoadDataFromDB and written unquoted by
    ''' both SQL builders. It defaults to -1 after ClearData.
    ''' </summary>
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
        End Get
        Set(ByVal Value As Integer)
            If lSubLevel = Value Then Exit Property
            lSubLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    'FatherNo
    Private strFatherNo As String
    ''' <summary>
    ''' FatherNo is stored and written as text like the other number-style keys. This class does not
    ''' check that the referenced row exists or that it agrees with SubLevel.
    ''' </summary>
    Public Property FatherNo() As String
        Get
            FatherNo = strFatherNo
        End Get
        Set(ByVal Value As String)
            If strFatherNo = Value Then Exit Property
            strFatherNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'StandarCode
    Private strStandarCode As String
    Public Property StandarCode() As String
        Get
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode = Value Then Exit Property
            strStandarCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'SubtractName
    Private strSubtractName As String
    Public Property SubtractName() As String
        Get
            SubtractName = strSubtractName
        End Get
        Set(ByVal Value As String)
            If strSubtractName = Value Then Exit Property
            strSubtractName = Value
            ChangeObjStatus()
        End Set
    End Property

    'USDBankName
    Private strUSDBankName As String
    Public Property USDBankName() As String
        Get
            USDBankName = strUSDBankName
        End Get
        Set(ByVal Value As String)
            If strUSDBankName = Value Then Exit Property
            strUSDBankName = Value
            ChangeObjStatus()
        End Set
    End Property

    'USDBankCode
    Private strUSDBankCode As String
    Public Property USDBankCode() As String
        Get
            USDBankCode = strUSDBankCode
        End Get
        Set(ByVal Value As String)
            If strUSDBankCode = Value Then Exit Property
            strUSDBankCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'RMBBankName
    Private strRMBBankName As String
    Public Property RMBBankName() As String
        Get
            RMBBankName = strRMBBankName
        End Get
        Set(ByVal Value As String)
            If strRMBBankName = Value Then Exit Property
            strRMBBankName = Value
            ChangeObjStatus()
        End Set
    End Property

    'RMBBankCode
    Private strRMBBankCode As String
    Public Property RMBBankCode() As String
        Get
            RMBBankCode = strRMBBankCode
        End Get
        Set(ByVal Value As String)
            If strRMBBankCode = Value Then Exit Property
            strRMBBankCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'FreeStockDays
    Private lFreeStockDays As Integer
    ''' <summary>
    ''' FreeStockDays is compared as an Integer. Setting it to -1, the ClearData default, on a
    ''' cleared object counts as no change and does not alter the status, which stays STS_NEW in
    ''' that case anyway.
    ''' </summary>
    Public Property FreeStockDays() As Integer
        Get
            FreeStockDays = lFreeStockDays
        End Get
        Set(ByVal Value As Integer)
            If lFreeStockDays = Value Then Exit Property
            lFreeStockDays = Value
            ChangeObjStatus()
        End Set
    End Property

    'FinCode
    Private strFinCode As String
    Public Property FinCode() As String
        Get
            FinCode = strFinCode
        End Get
        Set(ByVal Value As String)
            If strFinCode = Value Then Exit Property
            strFinCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjTypeIdx
    Private lObjTypeIdx As Integer
    Public Property ObjTypeIdx() As Integer
        Get
            ObjTypeIdx = lObjTypeIdx
        End Get
        Set(ByVal Value As Integer)
            If lObjTypeIdx = Value Then Exit Property
            lObjTypeIdx = Value
            ChangeObjStatus()
        End Set
    End Property

    'DebitCount
    Private cDebitCount As Decimal
    ''' <summary>
    ''' Decimal amounts are compared exactly with =, so 10 and 10.00 count as the same value and
    ''' leave the status alone. ClearData resets the four Debit fields and the three sales rates to
    ''' 0 rather than -1.
    ''' </summary>
    Public Property DebitCount() As Decimal
        Get
            DebitCount = cDebitCount
        End Get
        Set(ByVal Value As Decimal)
            If cDebitCount = Value Then Exit Property
            cDebitCount = Value
            ChangeObjStatus()
        End Set
    End Property

    'DebitPayTotal
    Private cDebitPayTotal As Decimal
    Public Property DebitPayTotal() As Decimal
        Get
            DebitPayTotal = cDebitPayTotal
        End Get
        Set(ByVal Value As Decimal)
            If cDebitPayTotal = Value Then Exit Property
            cDebitPayTotal = Value
            ChangeObjStatus()
        End Set
    End Property

    'DebitMin
    Private cDebitMin As Decimal
    Public Property DebitMin() As Decimal
        Get
            DebitMin = cDebitMin
        End Get
        Set(ByVal Value As Decimal)
            If cDebitMin = Value Then Exit Property
            cDebitMin = Value
            ChangeObjStatus()
        End Set
    End Property

    'DebitFreeze
    Private cDebitFreeze As Decimal
    Public Property DebitFreeze() As Decimal
        Get
            DebitFreeze = cDebitFreeze
        End Get
        Set(ByVal Value As Decimal)
            If cDebitFreeze = Value Then Exit Property
            cDebitFreeze = Value
            ChangeObjStatus()
        End Set
    End Property

    'ClassType
    Private lClassType As Integer
    ''' <summary>
    ''' ClassType follows the Integer pattern: -1 after ClearData, copied from the column on load,
    ''' and written unquoted in both the Update and the Insert.
    ''' </summary>
    Public Property ClassType() As Integer
        Get
            ClassType = lClassType
        End Get
        Set(ByVal Value As Integer)
            If lClassType = Value Then Exit Property
            lClassType = Value
            ChangeObjStatus()
        End Set
    End Property

    'DistributeNo
    Private strDistributeNo As String
    Public Property DistributeNo() As String
        Get
            DistributeNo = strDistributeNo
        End Get
        Set(ByVal Value As String)
            If strDistributeNo = Value Then Exit Property
            strDistributeNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'BLOriCount
    Private lBLOriCount As Integer
    Public Property BLOriCount() As Integer
        Get
            BLOriCount = lBLOriCount
        End Get
        Set(ByVal Value As Integer)
            If lBLOriCount = Value Then Exit Property
            lBLOriCount = Value
            ChangeObjStatus()
        End Set
    End Property

    'BLCopyCount
    Private lBLCopyCount As Integer
    Public Property BLCopyCount() As Integer
        Get
            BLCopyCount = lBLCopyCount
        End Get
        Set(ByVal Value As Integer)
            If lBLCopyCount = Value Then Exit Property
            lBLCopyCount = Value
            ChangeObjStatus()
        End Set
    End Property

    'BLIssueType
    Private lBLIssueType As Integer
    Public Property BLIssueType() As Integer
        Get
            BLIssueType = lBLIssueType
        End Get
        Set(ByVal Value As Integer)
            If lBLIssueType = Value Then Exit Property
            lBLIssueType = Value
            ChangeObjStatus()
        End Set
    End Property

    'AccPayType
    Private lAccPayType As Integer
    Public Property AccPayType() As Integer
        Get
            AccPayType = lAccPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccPayType = Value Then Exit Property
            lAccPayType = Value
            ChangeObjStatus()
        End Set
    End Property

    'GiftType
    Private lGiftType As Integer
    Public Property GiftType() As Integer
        Get
            GiftType = lGiftType
        End Get
        Set(ByVal Value As Integer)
            If lGiftType = Value Then Exit Property
            lGiftType = Value
            ChangeObjStatus()
        End Set
    End Property

    'PayObjType
    Private lPayObjType As Integer
    Public Property PayObjType() As Integer
        Get
            PayObjType = lPayObjType
        End Get
        Set(ByVal Value As Integer)
            If lPayObjType = Value Then Exit Property
            lPayObjType = Value
            ChangeObjStatus()
        End Set
    End Property

    'OutPutType
    Private lOutPutType As Integer
    Public Property OutPutType() As Integer
        Get
            OutPutType = lOutPutType
        End Get
        Set(ByVal Value As Integer)
            If lOutPutType = Value Then Exit Property
            lOutPutType = Value
            ChangeObjStatus()
        End Set
    End Property

    'AccPayMonType
    Private lAccPayMonType As Integer
    Public Property AccPayMonType() As Integer
        Get
            AccPayMonType = lAccPayMonType
        End Get
        Set(ByVal Value As Integer)
            If lAccPayMonType = Value Then Exit Property
            lAccPayMonType = Value
            ChangeObjStatus()
        End Set
    End Property

    'AccCutDay
    Private lAccCutDay As Integer
    Public Property AccCutDay() As Integer
        Get
            AccCutDay = lAccCutDay
        End Get
        Set(ByVal Value As Integer)
            If lAccCutDay = Value Then Exit Property
            lAccCutDay = Value
            ChangeObjStatus()
        End Set
    End Property

    'AccPayDay
    Private lAccPayDay As Integer
    Public Property AccPayDay() As Integer
        Get
            AccPayDay = lAccPayDay
        End Get
        Set(ByVal Value As Integer)
            If lAccPayDay = Value Then Exit Property
            lAccPayDay = Value
            ChangeObjStatus()
        End Set
    End Property

    'FeeSeperate
    Private strFeeSeperate As String
    ''' <summary>
    ''' FeeSeperate is held as a String even though most type-like fields here are Integers. It is
    ''' quoted in both SQL builders and defaults to an empty string.
    ''' </summary>
    Public Property FeeSeperate() As String
        Get
            FeeSeperate = strFeeSeperate
        End Get
        Set(ByVal Value As String)
            If strFeeSeperate = Value Then Exit Property
            strFeeSeperate = Value
            ChangeObjStatus()
        End Set
    End Property

    'NPNetType
    Private lNPNetType As Integer
    Public Property NPNetType() As Integer
        Get
            NPNetType = lNPNetType
        End Get
        Set(ByVal Value As Integer)
            If lNPNetType = Value Then Exit Property
            lNPNetType = Value
            ChangeObjStatus()
        End Set
    End Property

    'NPOwnType
    Private lNPOwnType As Integer
    Public Property NPOwnType() As Integer
        Get
            NPOwnType = lNPOwnType
        End Get
        Set(ByVal Value As Integer)
            If lNPOwnType = Value Then Exit Property
            lNPOwnType = Value
            ChangeObjStatus()
        End Set
    End Property

    'SalesRate
    Private cSalesRate As Decimal
    ''' <summary>
    ''' SalesRate, Sales1Rate and Sales2Rate are Decimals that sit alongside the string numbers
    ''' SalesNo, Sales1No and Sales2No. This class stores each of them independently and never
    ''' checks that the rates add up to anything.
    ''' </summary>
    Public Property SalesRate() As Decimal
        Get
            SalesRate = cSalesRate
        End Get
        Set(ByVal Value As Decimal)
            If cSalesRate = Value Then Exit Property
            cSalesRate = Value
            ChangeObjStatus()
        End Set
    End Property

    'Sales1No
    Private strSales1No As String
    Public Property Sales1No() As String
        Get
            Sales1No = strSales1No
        End Get
        Set(ByVal Value As String)
            If strSales1No = Value Then Exit Property
            strSales1No = Value
            ChangeObjStatus()
        End Set
    End Property

    'Sales1Rate
    Private cSales1Rate As Decimal
    Public Property Sales1Rate() As Decimal
        Get
            Sales1Rate = cSales1Rate
        End Get
        Set(ByVal Value As Decimal)
            If cSales1Rate = Value Then Exit Property
            cSales1Rate = Value
            ChangeObjStatus()
        End Set
    End Property

    'Sales2No
    Private strSales2No As String
    Public Property Sales2No() As String
        Get
            Sales2No = strSales2No
        End Get
        Set(ByVal Value As String)
            If strSales2No = Value Then Exit Property
            strSales2No = Value
            ChangeObjStatus()
        End Set
    End Property

    'Sales2Rate
    Private cSales2Rate As Decimal
    Public Property Sales2Rate() As Decimal
        Get
            Sales2Rate = cSales2Rate
        End Get
        Set(ByVal Value As Decimal)
            If cSales2Rate = Value Then Exit Property
            cSales2Rate = Value
            ChangeObjStatus()
        End Set
    End Property

    'ContractCode
    Private strContractCode As String
    Public Property ContractCode() As String
        Get
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode = Value Then Exit Property
            strContractCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'ContractDate
    Private dtContractDate As Date
    ''' <summary>
    ''' Dates are compared with =, which includes the time of day. A value differing only by seconds
    ''' therefore counts as a change. The 1900-01-01 default set by ClearData is what an unset date
    ''' writes to the database.
    ''' </summary>
    Public Property ContractDate() As Date
        Get
            ContractDate = dtContractDate
        End Get
        Set(ByVal Value As Date)
            If dtContractDate = Value Then Exit Property
            dtContractDate = Value
            ChangeObjStatus()
        End Set
    End Property

    'InvoHead
    Private strInvoHead As String
    Public Property InvoHead() As String
        Get
            InvoHead = strInvoHead
        End Get
        Set(ByVal Value As String)
            If strInvoHead = Value Then Exit Property
            strInvoHead = Value
            ChangeObjStatus()
        End Set
    End Property

    'LicenseCode
    Private strLicenseCode As String
    Public Property LicenseCode() As String
        Get
            LicenseCode = strLicenseCode
        End Get
        Set(ByVal Value As String)
            If strLicenseCode = Value Then Exit Property
            strLicenseCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'OrgCode
    Private strOrgCode As String
    Public Property OrgCode() As String
        Get
            OrgCode = strOrgCode
        End Get
        Set(ByVal Value As String)
            If strOrgCode = Value Then Exit Property
            strOrgCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'CheckCode
    Private strCheckCode As String
    Public Property CheckCode() As String
        Get
            CheckCode = strCheckCode
        End Get
        Set(ByVal Value As String)
            If strCheckCode = Value Then Exit Property
            strCheckCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'HXIssueType
    Private lHXIssueType As Integer
    Public Property HXIssueType() As Integer
        Get
            HXIssueType = lHXIssueType
        End Get
        Set(ByVal Value As Integer)
            If lHXIssueType = Value Then Exit Property
            lHXIssueType = Value
            ChangeObjStatus()
        End Set
    End Property

    'WebSite
    Private strWebSite As String
    Public Property WebSite() As String
        Get
            WebSite = strWebSite
        End Get
        Set(ByVal Value As String)
            If strWebSite = Value Then Exit Property
            strWebSite = Value
            ChangeObjStatus()
        End Set
    End Property

    'MTMKPersonNo
    Private strMTMKPersonNo As String
    ''' <summary>
    ''' SaveToDB does not stamp any audit values. MTMKPersonNo, MTMKDate, MTLastPersonNo and
    ''' MTLastDate are written exactly as they were last loaded or assigned, so callers set them
    ''' before saving if they need them current.
    ''' </summary>
    Public Property MTMKPersonNo() As String
        Get
            MTMKPersonNo = strMTMKPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTMKPersonNo = Value Then Exit Property
            strMTMKPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'MTMKDate
    Private dtMTMKDate As Date
    Public Property MTMKDate() As Date
        Get
            MTMKDate = dtMTMKDate
        End Get
        Set(ByVal Value As Date)
            If dtMTMKDate = Value Then Exit Property
            dtMTMKDate = Value
            ChangeObjStatus()
        End Set
    End Property

    'MTLastPersonNo
    Private strMTLastPersonNo As String
    Public Property MTLastPersonNo() As String
        Get
            MTLastPersonNo = strMTLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTLastPersonNo = Value Then Exit Property
            strMTLastPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'MTLastDate
    Private dtMTLastDate As Date
    Public Property MTLastDate() As Date
        Get
            MTLastDate = dtMTLastDate
        End Get
        Set(ByVal Value As Date)
            If dtMTLastDate = Value Then Exit Property
            dtMTLastDate = Value
            ChangeObjStatus()
        End Set
    End Property

    'CompanyNote
    Private strCompanyNote As String
    Public Property CompanyNote() As String
        Get
            CompanyNote = strCompanyNote
        End Get
        Set(ByVal Value As String)
            If strCompanyNote = Value Then Exit Property
            strCompanyNote = Value
            ChangeObjStatus()
        End Set
    End Property

    'SectionNo
    Private strSectionNo As String
    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo = Value Then Exit Property
            strSectionNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'MakingDate
    Private dtMakingDate As Date
    ''' <summary>
    ''' MakingDate, like the other Date fields, is read through DB_MyDate and written as text in the
    ''' yyyy-MM-dd HH:mm:ss format.
    ''' </summary>
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal Value As Date)
            If dtMakingDate = Value Then Exit Property
            dtMakingDate = Value
            ChangeObjStatus()
        End Set
    End Property

    'MakingPersonNo
    Private strMakingPersonNo As String
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal Value As String)
            If strMakingPersonNo = Value Then Exit Property
            strMakingPersonNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'ContractBeginDate
    Private dtContractBeginDate As Date
    Public Property ContractBeginDate() As Date
        Get
            ContractBeginDate = dtContractBeginDate
        End Get
        Set(ByVal Value As Date)
            If dtContractBeginDate = Value Then Exit Property
            dtContractBeginDate = Value
            ChangeObjStatus()
        End Set
    End Property

    'VATNote
    Private strVATNote As String
    Public Property VATNote() As String
        Get
            VATNote = strVATNote
        End Get
        Set(ByVal Value As String)
            If strVATNote = Value Then Exit Property
            strVATNote = Value
            ChangeObjStatus()
        End Set
    End Property

    'WMSInFeeGrpNo
    Private strWMSInFeeGrpNo As String
    Public Property WMSInFeeGrpNo() As String
        Get
            WMSInFeeGrpNo = strWMSInFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSInFeeGrpNo = Value Then Exit Property
            strWMSInFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'WMSOutFeeGrpNo
    Private strWMSOutFeeGrpNo As String
    Public Property WMSOutFeeGrpNo() As String
        Get
            WMSOutFeeGrpNo = strWMSOutFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSOutFeeGrpNo = Value Then Exit Property
            strWMSOutFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'WMSStkFeeGrpNo
    Private strWMSStkFeeGrpNo As String
    Public Property WMSStkFeeGrpNo() As String
        Get
            WMSStkFeeGrpNo = strWMSStkFeeGrpNo
        End Get
        Set(ByVal Value As String)
            If strWMSStkFeeGrpNo = Value Then Exit Property
            strWMSStkFeeGrpNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'OWNerType
    Private lOWNerType As Integer
    ''' <summary>
    ''' OWNerType and the Integer type fields that follow default to -1 after ClearData, and both
    ''' SQL builders emit them without quotes.
    ''' </summary>
    Public Property OWNerType() As Integer
        Get
            OWNerType = lOWNerType
        End Get
        Set(ByVal Value As Integer)
            If lOWNerType = Value Then Exit Property
            lOWNerType = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjInnerType
    Private lObjInnerType As Integer
    Public Property ObjInnerType() As Integer
        Get
            ObjInnerType = lObjInnerType
        End Get
        Set(ByVal Value As Integer)
            If lObjInnerType = Value Then Exit Property
            lObjInnerType = Value
            ChangeObjStatus()
        End Set
    End Property

    'InvoType
    Private lInvoType As Integer
    Public Property InvoType() As Integer
        Get
            InvoType = lInvoType
        End Get
        Set(ByVal Value As Integer)
            If lInvoType = Value Then Exit Property
            lInvoType = Value
            ChangeObjStatus()
        End Set
    End Property

    'TaxRateType
    Private lTaxRateType As Integer
    Public Property TaxRateType() As Integer
        Get
            TaxRateType = lTaxRateType
        End Get
        Set(ByVal Value As Integer)
            If lTaxRateType = Value Then Exit Property
            lTaxRateType = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjProvinceNo
    Private strObjProvinceNo As String
    Public Property ObjProvinceNo() As String
        Get
            ObjProvinceNo = strObjProvinceNo
        End Get
        Set(ByVal Value As String)
            If strObjProvinceNo = Value Then Exit Property
            strObjProvinceNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjAreaNo
    Private strObjAreaNo As String
    Public Property ObjAreaNo() As String
        Get
            ObjAreaNo = strObjAreaNo
        End Get
        Set(ByVal Value As String)
            If strObjAreaNo = Value Then Exit Property
            strObjAreaNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'IncomeLevel
    Private lIncomeLevel As Integer
    Public Property IncomeLevel() As Integer
        Get
            IncomeLevel = lIncomeLevel
        End Get
        Set(ByVal Value As Integer)
            If lIncomeLevel = Value Then Exit Property
            lIncomeLevel = Value
            ChangeObjStatus()
        End Set
    End Property

    'MTAppType
    Private lMTAppType As Integer
    Public Property MTAppType() As Integer
        Get
            MTAppType = lMTAppType
        End Get
        Set(ByVal Value As Integer)
            If lMTAppType = Value Then Exit Property
            lMTAppType = Value
            ChangeObjStatus()
        End Set
    End Property

    'DefLocationNo
    Private strDefLocationNo As String
    Public Property DefLocationNo() As String
        Get
            DefLocationNo = strDefLocationNo
        End Get
        Set(ByVal Value As String)
            If strDefLocationNo = Value Then Exit Property
            strDefLocationNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'ProfitCenterNo
    Private strProfitCenterNo As String
    Public Property ProfitCenterNo() As String
        Get
            ProfitCenterNo = strProfitCenterNo
        End Get
        Set(ByVal Value As String)
            If strProfitCenterNo = Value Then Exit Property
            strProfitCenterNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'AffiliatedNo
    Private strAffiliatedNo As String
    Public Property AffiliatedNo() As String
        Get
            AffiliatedNo = strAffiliatedNo
        End Get
        Set(ByVal Value As String)
            If strAffiliatedNo = Value Then Exit Property
            strAffiliatedNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'BRIVEVIOPayType
    Private lBRIVEVIOPayType As Integer
    Public Property BRIVEVIOPayType() As Integer
        Get
            BRIVEVIOPayType = lBRIVEVIOPayType
        End Get
        Set(ByVal Value As Integer)
            If lBRIVEVIOPayType = Value Then Exit Property
            lBRIVEVIOPayType = Value
            ChangeObjStatus()
        End Set
    End Property

    'BankType
    Private lBankType As Integer
    Public Property BankType() As Integer
        Get
            BankType = lBankType
        End Get
        Set(ByVal Value As Integer)
            If lBankType = Value Then Exit Property
            lBankType = Value
            ChangeObjStatus()
        End Set
    End Property

    'ObjPort
    Private lObjPort As Integer
    Public Property ObjPort() As Integer
        Get
            ObjPort = lObjPort
        End Get
        Set(ByVal Value As Integer)
            If lObjPort = Value Then Exit Property
            lObjPort = Value
            ChangeObjStatus()
        End Set
    End Property

    'CustomsTen
    Private strCustomsTen As String
    Public Property CustomsTen() As String
        Get
            CustomsTen = strCustomsTen
        End Get
        Set(ByVal Value As String)
            If strCustomsTen = Value Then Exit Property
            strCustomsTen = Value
            ChangeObjStatus()
        End Set
    End Property

    'QuarantineTen
    Private strQuarantineTen As String
    Public Property QuarantineTen() As String
        Get
            QuarantineTen = strQuarantineTen
        End Get
        Set(ByVal Value As String)
            If strQuarantineTen = Value Then Exit Property
            strQuarantineTen = Value
            ChangeObjStatus()
        End Set
    End Property

    'SocialCredit
    Private strSocialCredit As String
    Public Property SocialCredit() As String
        Get
            SocialCredit = strSocialCredit
        End Get
        Set(ByVal Value As String)
            If strSocialCredit = Value Then Exit Property
            strSocialCredit = Value
            ChangeObjStatus()
        End Set
    End Property

    'ManualNo
    Private strManualNo As String
    Public Property ManualNo() As String
        Get
            ManualNo = strManualNo
        End Get
        Set(ByVal Value As String)
            If strManualNo = Value Then Exit Property
            strManualNo = Value
            ChangeObjStatus()
        End Set
    End Property

    'TradeNations
    Private strTradeNations As String
    Public Property TradeNations() As String
        Get
            TradeNations = strTradeNations
        End Get
        Set(ByVal Value As String)
            If strTradeNations = Value Then Exit Property
            strTradeNations = Value
            ChangeObjStatus()
        End Set
    End Property

    'AEOCode
    Private strAEOCode As String
    ''' <summary>
    ''' AEOCode is the last column in every list: last read in LoadDataFromDB, last Set item in
    ''' GetUpdateSQL, and last column and value in GetInsertSQL. A new column added after it must
    ''' also get a separating comma in both SQL builders, because the final item in each is written
    ''' without one.
    ''' </summary>
    Public Property AEOCode() As String
        Get
            AEOCode = strAEOCode
        End Get
        Set(ByVal Value As String)
            If strAEOCode = Value Then Exit Property
            strAEOCode = Value
            ChangeObjStatus()
        End Set
    End Property

    'Load Data from Database
    Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        '出错处理
        On Error GoTo L1

        ' An empty argument falls back to the current ObjectNo. If that is also empty, the
        ' function returns its default False at once, without changing the fields, the status or
        ' ErrorMessage.
        If strKey = "" Then strKey = strObjectNo
        If strKey = "" Then Exit Function

        LoadFromDB = False

        ' The connection is checked before any read. Without a connection, the message is set and
        ' the handler below clears the whole object. If G_objService itself is Nothing, the call
        ' raises an error, which On Error also routes to that handler.
        If G_objService.DB_IsConnect() Then
            ' LoadDataFromDB fills every column field but sets neither ObjectNo nor the status.
            ' That is why strObjectNo is assigned here, and STS_LOADED below, only after the row
            ' has been found.
            If LoadDataFromDB(strKey) Then
                strObjectNo = strKey
                LoadFromDB = True
            Else
                ' A missing row reaches the handler without a message of its own, so only the
                ' ErrorToString() result is appended to ErrorMessage.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '设置状态，错误信息
        lObjStatus = SysConst.SysObjStatusConstants.STS_LOADED
        ' The normal path ends here with the row loaded and status STS_LOADED. The handler below
        ' runs only through GoTo or a runtime error.
        Exit Function

        '出错处理
L1:     ClearData(False)
        ' The handler calls ClearData before recording the error, so a failed load leaves an empty
        ' STS_NEW object with ObjectNo cleared rather than the values held before the call. A
        ' SaveToDB straight after a failed load would therefore try to insert a row of defaults.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    '复制，将数据从数据库记录复制到另一个对象中
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '预设为False
        CopyFromDB = False

        ' The key fallback works as in LoadFromDB: an empty argument uses the current ObjectNo,
        ' and if both are empty the result is False with nothing changed.
        If strKey = "" Then strKey = strObjectNo
        If strKey = "" Then Exit Function
        ' Shortcut for an object that already holds the unedited source row. Nothing is read; as
        ' on the reload path, ObjectNo is emptied and the status becomes STS_NEW. A record in
        ' STS_CHANGED does not take this branch and is reloaded below, which discards its unsaved
        ' edits.
        If strKey = strObjectNo And lObjStatus = SysConst.SysObjStatusConstants.STS_LOADED Then
            '设置为新增状态
            strObjectNo = ""
            lObjStatus = SysConst.SysObjStatusConstants.STS_NEW
            CopyFromDB = True
            Exit Function
        End If

        '从数据库读取内容
        If LoadFromDB(strKey) Then
            '设置状态为STS_NEW
            strObjectNo = ""
            ' LoadFromDB has just set ObjectNo and STS_LOADED; both are overridden so the copied
            ' values count as a new record. The caller assigns a new ObjectNo before SaveToDB,
            ' because GetInsertSQL writes strObjectNo as the key. For example, copying A01,
            ' setting ObjectNo to A02 and saving inserts row A02 with every other column taken
            ' from A01.
            lObjStatus = SysConst.SysObjStatusConstants.STS_NEW
            CopyFromDB = True
        Else
            ' On failure, LoadFromDB has already cleared the object and recorded the error text,
            ' so only False is returned here.
            Exit Function
        End If
    End Function
    '保存，保存数据到数据库
    Public Function SaveToDB() As Boolean
        Dim strSQL As String

        '出错处理
        On Error GoTo L1

        ' Without a connection, nothing is written and the status stays as it was, so the same
        ' object can be saved again once a connection exists.
        If G_objService.DB_IsConnect() Then
            '判断当前状态
            Select Case lObjStatus
                ' A new object is inserted in full. After a successful Insert, the status becomes
                ' STS_LOADED, so a second SaveToDB with no edits in between returns True without
                ' running SQL.
                Case SysConst.SysObjStatusConstants.STS_NEW
                    strSQL = GetInsertSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '设置状态
                        lObjStatus = SysConst.SysObjStatusConstants.STS_LOADED
                        SaveToDB = True
                    Else
                        ' A failed Insert leaves the status at STS_NEW and the fields untouched,
                        ' so the caller can correct the values and call SaveToDB again.
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                ' A changed object is written with an Update that rewrites every column of the row
                ' whose ObjectNo equals strObjectNo. The status returns to STS_LOADED only when
                ' DB_ExecUpdateSQL reports success.
                Case SysConst.SysObjStatusConstants.STS_CHANGED
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        '设置状态
                        lObjStatus = SysConst.SysObjStatusConstants.STS_LOADED
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded object without edits has nothing to write and counts as a successful
                ' save.
                Case SysConst.SysObjStatusConstants.STS_LOADED
                    SaveToDB = True
                ' Any other status, including STS_DELETE, which in this class only the ObjStatus
                ' setter can set, is refused with a status error and no SQL is run.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function

        '出错处理
L1:
        ' Unlike the handler in LoadFromDB, this one does not call ClearData. After a failed save,
        ' the object keeps its values and status, and the function returns its default False.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    '删除数据库记录
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        Dim strSQL As String

        '出错处理
        On Error GoTo L1

        ' The key fallback matches LoadFromDB, but an empty key here returns False with a message
        ' of its own and skips the handler.
        If strKey = "" Then strKey = strObjectNo
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' LoadDataFromDB is used to confirm the row exists, and as a side effect it copies that
        ' row's columns into this object; ObjectNo and the status are not changed. When strKey
        ' differs from the current ObjectNo, the object's values are replaced by the other row's
        ' values, even if the Delete below then fails.
        If LoadDataFromDB(strKey) = False Then
            Delete = False
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If

        If G_objService.DB_IsConnect() = True Then
            ' The Delete is keyed on strKey, the argument or its fallback, not on whatever
            ' strObjectNo holds. The key is passed through SB_FormatSQLString before it is placed
            ' between the quotes.
            strSQL = "Delete From MTObject Where ObjectNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"
            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                '设置状态
                lObjStatus = SysConst.SysObjStatusConstants.STS_NEW
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清除属性
        ClearData(False)
        ' After a successful delete, ClearData empties every field and ObjectNo and sets STS_NEW
        ' again. Anything needed from the deleted row, such as its number, has to be read before
        ' calling Delete.
        Exit Function

        '出错处理
L1:     strErrorMsg = strErrorMsg & ErrorToString()
        ' On failure, the values copied by LoadDataFromDB stay in the fields and the function
        ' returns its default False.
        Exit Function
    End Function
    '从物理数据库完整调入数据
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        '出错处理
        On Error GoTo L0
        Dim objRS As Recordset
        ' The query selects every column for the given key. Only the first row of the result is
        ' read. When no row matches, EOF ends the function with False and no error text.
        objRS = G_objService.DB_ExecSelectSQL("Select * From MTObject Where ObjectNo= '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        If objRS.EOF Then
            LoadDataFromDB = False
            Exit Function
        End If

        '获存属性值
        LoadDataFromDB = True
        ' Strings are read through SB_MyTrim, Integers and Decimals through SB_MyVal, and dates
        ' through DB_MyDate. Under Option Strict Off, each result is converted implicitly to the
        ' field's declared type. Fields("...") must name an existing column; an unknown name
        ' raises an error that lands in L0.
        strRemberCode = G_objService.SB_MyTrim(objRS.Fields("RemberCode").Value)
        strObjectNameC = G_objService.SB_MyTrim(objRS.Fields("ObjectNameC").Value)
        strObjectNameE = G_objService.SB_MyTrim(objRS.Fields("ObjectNameE").Value)
        lValidFlag = G_objService.SB_MyVal(objRS.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRS.Fields("DeleteFlag").Value)
        lObjectType = G_objService.SB_MyVal(objRS.Fields("ObjectType").Value)
        strSalesNo = G_objService.SB_MyTrim(objRS.Fields("SalesNo").Value)
        strAgentNo = G_objService.SB_MyTrim(objRS.Fields("AgentNo").Value)
        strAddress = G_objService.SB_MyTrim(objRS.Fields("Address").Value)
        strZipCode = G_objService.SB_MyTrim(objRS.Fields("ZipCode").Value)
        strLinkMan1 = G_objService.SB_MyTrim(objRS.Fields("LinkMan1").Value)
        strFax1 = G_objService.SB_MyTrim(objRS.Fields("Fax1").Value)
        strTel1 = G_objService.SB_MyTrim(objRS.Fields("Tel1").Value)
        strEMail1 = G_objService.SB_MyTrim(objRS.Fields("EMail1").Value)
        strLinkMan2 = G_objService.SB_MyTrim(objRS.Fields("LinkMan2").Value)
        strFax2 = G_objService.SB_MyTrim(objRS.Fields("Fax2").Value)
        strTel2 = G_objService.SB_MyTrim(objRS.Fields("Tel2").Value)
        strEMail2 = G_objService.SB_MyTrim(objRS.Fields("EMail2").Value)
        strLinkMan3 = G_objService.SB_MyTrim(objRS.Fields("LinkMan3").Value)
        strFax3 = G_objService.SB_MyTrim(objRS.Fields("Fax3").Value)
        strTel3 = G_objService.SB_MyTrim(objRS.Fields("Tel3").Value)
        strEMail3 = G_objService.SB_MyTrim(objRS.Fields("EMail3").Value)
        strCustomCode = G_objService.SB_MyTrim(objRS.Fields("CustomCode").Value)
        strCity = G_objService.SB_MyTrim(objRS.Fields("City").Value)
        strCoutryNo = G_objService.SB_MyTrim(objRS.Fields("CoutryNo").Value)
        strTaxCode = G_objService.SB_MyTrim(objRS.Fields("TaxCode").Value)
        strObjectNote = G_objService.SB_MyTrim(objRS.Fields("ObjectNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRS.Fields("DepartmentNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRS.Fields("ClassNo").Value)
        lSubLevel = G_objService.SB_MyVal(objRS.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(objRS.Fields("FatherNo").Value)
        strStandarCode = G_objService.SB_MyTrim(objRS.Fields("StandarCode").Value)
        strSubtractName = G_objService.SB_MyTrim(objRS.Fields("SubtractName").Value)
        strUSDBankName = G_objService.SB_MyTrim(objRS.Fields("USDBankName").Value)
        strUSDBankCode = G_objService.SB_MyTrim(objRS.Fields("USDBankCode").Value)
        strRMBBankName = G_objService.SB_MyTrim(objRS.Fields("RMBBankName").Value)
        strRMBBankCode = G_objService.SB_MyTrim(objRS.Fields("RMBBankCode").Value)
        lFreeStockDays = G_objService.SB_MyVal(objRS.Fields("FreeStockDays").Value)
        strFinCode = G_objService.SB_MyTrim(objRS.Fields("FinCode").Value)
        lObjTypeIdx = G_objService.SB_MyVal(objRS.Fields("ObjTypeIdx").Value)
        ' The four Debit amounts come through SB_MyVal like the Integer fields. Assigning the
        ' result to a Decimal field keeps the fractional part, which an Integer field would not.
        cDebitCount = G_objService.SB_MyVal(objRS.Fields("DebitCount").Value)
        cDebitPayTotal = G_objService.SB_MyVal(objRS.Fields("DebitPayTotal").Value)
        cDebitMin = G_objService.SB_MyVal(objRS.Fields("DebitMin").Value)
        cDebitFreeze = G_objService.SB_MyVal(objRS.Fields("DebitFreeze").Value)
        lClassType = G_objService.SB_MyVal(objRS.Fields("ClassType").Value)
        strDistributeNo = G_objService.SB_MyTrim(objRS.Fields("DistributeNo").Value)
        lBLOriCount = G_objService.SB_MyVal(objRS.Fields("BLOriCount").Value)
        lBLCopyCount = G_objService.SB_MyVal(objRS.Fields("BLCopyCount").Value)
        lBLIssueType = G_objService.SB_MyVal(objRS.Fields("BLIssueType").Value)
        lAccPayType = G_objService.SB_MyVal(objRS.Fields("AccPayType").Value)
        lGiftType = G_objService.SB_MyVal(objRS.Fields("GiftType").Value)
        lPayObjType = G_objService.SB_MyVal(objRS.Fields("PayObjType").Value)
        lOutPutType = G_objService.SB_MyVal(objRS.Fields("OutPutType").Value)
        lAccPayMonType = G_objService.SB_MyVal(objRS.Fields("AccPayMonType").Value)
        lAccCutDay = G_objService.SB_MyVal(objRS.Fields("AccCutDay").Value)
        lAccPayDay = G_objService.SB_MyVal(objRS.Fields("AccPayDay").Value)
        strFeeSeperate = G_objService.SB_MyTrim(objRS.Fields("FeeSeperate").Value)
        lNPNetType = G_objService.SB_MyVal(objRS.Fields("NPNetType").Value)
        lNPOwnType = G_objService.SB_MyVal(objRS.Fields("NPOwnType").Value)
        cSalesRate = G_objService.SB_MyVal(objRS.Fields("SalesRate").Value)
        strSales1No = G_objService.SB_MyTrim(objRS.Fields("Sales1No").Value)
        cSales1Rate = G_objService.SB_MyVal(objRS.Fields("Sales1Rate").Value)
        strSales2No = G_objService.SB_MyTrim(objRS.Fields("Sales2No").Value)
        cSales2Rate = G_objService.SB_MyVal(objRS.Fields("Sales2Rate").Value)
        strContractCode = G_objService.SB_MyTrim(objRS.Fields("ContractCode").Value)
        ' Each date column is passed through DB_MyDate before it is stored in a Date field.
        ' GetUpdateSQL and GetInsertSQL later format these fields as yyyy-MM-dd HH:mm:ss.
        dtContractDate = G_objService.DB_MyDate(objRS.Fields("ContractDate").Value)
        strInvoHead = G_objService.SB_MyTrim(objRS.Fields("InvoHead").Value)
        strLicenseCode = G_objService.SB_MyTrim(objRS.Fields("LicenseCode").Value)
        strOrgCode = G_objService.SB_MyTrim(objRS.Fields("OrgCode").Value)
        strCheckCode = G_objService.SB_MyTrim(objRS.Fields("CheckCode").Value)
        lHXIssueType = G_objService.SB_MyVal(objRS.Fields("HXIssueType").Value)
        strWebSite = G_objService.SB_MyTrim(objRS.Fields("WebSite").Value)
        strMTMKPersonNo = G_objService.SB_MyTrim(objRS.Fields("MTMKPersonNo").Value)
        dtMTMKDate = G_objService.DB_MyDate(objRS.Fields("MTMKDate").Value)
        strMTLastPersonNo = G_objService.SB_MyTrim(objRS.Fields("MTLastPersonNo").Value)
        dtMTLastDate = G_objService.DB_MyDate(objRS.Fields("MTLastDate").Value)
        strCompanyNote = G_objService.SB_MyTrim(objRS.Fields("CompanyNote").Value)
        strSectionNo = G_objService.SB_MyTrim(objRS.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRS.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRS.Fields("MakingPersonNo").Value)
        dtContractBeginDate = G_objService.DB_MyDate(objRS.Fields("ContractBeginDate").Value)
        strVATNote = G_objService.SB_MyTrim(objRS.Fields("VATNote").Value)
        strWMSInFeeGrpNo = G_objService.SB_MyTrim(objRS.Fields("WMSInFeeGrpNo").Value)
        strWMSOutFeeGrpNo = G_objService.SB_MyTrim(objRS.Fields("WMSOutFeeGrpNo").Value)
        strWMSStkFeeGrpNo = G_objService.SB_MyTrim(objRS.Fields("WMSStkFeeGrpNo").Value)
        lOWNerType = G_objService.SB_MyVal(objRS.Fields("OWNerType").Value)
        lObjInnerType = G_objService.SB_MyVal(objRS.Fields("ObjInnerType").Value)
        lInvoType = G_objService.SB_MyVal(objRS.Fields("InvoType").Value)
        lTaxRateType = G_objService.SB_MyVal(objRS.Fields("TaxRateType").Value)
        strObjProvinceNo = G_objService.SB_MyTrim(objRS.Fields("ObjProvinceNo").Value)
        strObjAreaNo = G_objService.SB_MyTrim(objRS.Fields("ObjAreaNo").Value)
        lIncomeLevel = G_objService.SB_MyVal(objRS.Fields("IncomeLevel").Value)
        lMTAppType = G_objService.SB_MyVal(objRS.Fields("MTAppType").Value)
        strDefLocationNo = G_objService.SB_MyTrim(objRS.Fields("DefLocationNo").Value)
        strProfitCenterNo = G_objService.SB_MyTrim(objRS.Fields("ProfitCenterNo").Value)
        strAffiliatedNo = G_objService.SB_MyTrim(objRS.Fields("AffiliatedNo").Value)
        lBRIVEVIOPayType = G_objService.SB_MyVal(objRS.Fields("BRIVEVIOPayType").Value)
        lBankType = G_objService.SB_MyVal(objRS.Fields("BankType").Value)
        lObjPort = G_objService.SB_MyVal(objRS.Fields("ObjPort").Value)
        strCustomsTen = G_objService.SB_MyTrim(objRS.Fields("CustomsTen").Value)
        strQuarantineTen = G_objService.SB_MyTrim(objRS.Fields("QuarantineTen").Value)
        strSocialCredit = G_objService.SB_MyTrim(objRS.Fields("SocialCredit").Value)
        strManualNo = G_objService.SB_MyTrim(objRS.Fields("ManualNo").Value)
        strTradeNations = G_objService.SB_MyTrim(objRS.Fields("TradeNations").Value)
        strAEOCode = G_objService.SB_MyTrim(objRS.Fields("AEOCode").Value)
        Exit Function

        '出错处理
L0:
        ' This handler records the error but leaves the fields as they are. The caller decides
        ' what happens next: LoadFromDB clears the object, while Delete keeps whatever was read.
        strErrorMsg = strErrorMsg & ErrorToString()
        Exit Function
    End Function
    '生成update SQL
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        ' The Update rewrites every column from the fields, not only those that changed. A save
        ' after one edit therefore also writes back every value loaded with it, including the
        ' dates after they pass through DB_MyDate and Format.
        strSQL = "Update MTObject Set "
        strSQL = strSQL & "RemberCode ='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "ObjectNameC ='" & G_objService.SB_FormatSQLString(strObjectNameC) & "',"
        strSQL = strSQL & "ObjectNameE ='" & G_objService.SB_FormatSQLString(strObjectNameE) & "',"
        ' Integer fields are concatenated without quotes. For example, a ValidFlag of -1 produces
        ' the text ValidFlag =-1 in the statement.
        strSQL = strSQL & "ValidFlag =" & lValidFlag & ","
        strSQL = strSQL & "DeleteFlag =" & lDeleteFlag & ","
        strSQL = strSQL & "ObjectType =" & lObjectType & ","
        strSQL = strSQL & "SalesNo ='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "AgentNo ='" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "Address ='" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "ZipCode ='" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSQL = strSQL & "LinkMan1 ='" & G_objService.SB_FormatSQLString(strLinkMan1) & "',"
        strSQL = strSQL & "Fax1 ='" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL = strSQL & "Tel1 ='" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL = strSQL & "EMail1 ='" & G_objService.SB_FormatSQLString(strEMail1) & "',"
        strSQL = strSQL & "LinkMan2 ='" & G_objService.SB_FormatSQLString(strLinkMan2) & "',"
        strSQL = strSQL & "Fax2 ='" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSQL = strSQL & "Tel2 ='" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSQL = strSQL & "EMail2 ='" & G_objService.SB_FormatSQLString(strEMail2) & "',"
        strSQL = strSQL & "LinkMan3 ='" & G_objService.SB_FormatSQLString(strLinkMan3) & "',"
        strSQL = strSQL & "Fax3 ='" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSQL = strSQL & "Tel3 ='" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSQL = strSQL & "EMail3 ='" & G_objService.SB_FormatSQLString(strEMail3) & "',"
        strSQL = strSQL & "CustomCode ='" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & "City ='" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "CoutryNo ='" & G_objService.SB_FormatSQLString(strCoutryNo) & "',"
        strSQL = strSQL & "TaxCode ='" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSQL = strSQL & "ObjectNote ='" & G_objService.SB_FormatSQLString(strObjectNote) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "ClassNo ='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "SubLevel =" & lSubLevel & ","
        strSQL = strSQL & "FatherNo ='" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "StandarCode ='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "SubtractName ='" & G_objService.SB_FormatSQLString(strSubtractName) & "',"
        strSQL = strSQL & "USDBankName ='" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSQL = strSQL & "USDBankCode ='" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSQL = strSQL & "RMBBankName ='" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSQL = strSQL & "RMBBankCode ='" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSQL = strSQL & "FreeStockDays =" & lFreeStockDays & ","
        strSQL = strSQL & "FinCode ='" & G_objService.SB_FormatSQLString(strFinCode) & "',"
        strSQL = strSQL & "ObjTypeIdx =" & lObjTypeIdx & ","
        ' Decimal fields are turned into text by the & operator, which formats them by the current
        ' culture. With a period as the separator, 12.5 appears as DebitCount =12.5.
        strSQL = strSQL & "DebitCount =" & cDebitCount & ","
        strSQL = strSQL & "DebitPayTotal =" & cDebitPayTotal & ","
        strSQL = strSQL & "DebitMin =" & cDebitMin & ","
        strSQL = strSQL & "DebitFreeze =" & cDebitFreeze & ","
        strSQL = strSQL & "ClassType =" & lClassType & ","
        strSQL = strSQL & "DistributeNo ='" & G_objService.SB_FormatSQLString(strDistributeNo) & "',"
        strSQL = strSQL & "BLOriCount =" & lBLOriCount & ","
        strSQL = strSQL & "BLCopyCount =" & lBLCopyCount & ","
        strSQL = strSQL & "BLIssueType =" & lBLIssueType & ","
        strSQL = strSQL & "AccPayType =" & lAccPayType & ","
        strSQL = strSQL & "GiftType =" & lGiftType & ","
        strSQL = strSQL & "PayObjType =" & lPayObjType & ","
        strSQL = strSQL & "OutPutType =" & lOutPutType & ","
        strSQL = strSQL & "AccPayMonType =" & lAccPayMonType & ","
        strSQL = strSQL & "AccCutDay =" & lAccCutDay & ","
        strSQL = strSQL & "AccPayDay =" & lAccPayDay & ","
        strSQL = strSQL & "FeeSeperate ='" & G_objService.SB_FormatSQLString(strFeeSeperate) & "',"
        strSQL = strSQL & "NPNetType =" & lNPNetType & ","
        strSQL = strSQL & "NPOwnType =" & lNPOwnType & ","
        strSQL = strSQL & "SalesRate =" & cSalesRate & ","
        strSQL = strSQL & "Sales1No ='" & G_objService.SB_FormatSQLString(strSales1No) & "',"
        strSQL = strSQL & "Sales1Rate =" & cSales1Rate & ","
        strSQL = strSQL & "Sales2No ='" & G_objService.SB_FormatSQLString(strSales2No) & "',"
        strSQL = strSQL & "Sales2Rate =" & cSales2Rate & ","
        strSQL = strSQL & "ContractCode ='" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        ' Dates are written as quoted text in the yyyy-MM-dd HH:mm:ss form. For example, the
        ' ClearData default becomes ContractDate ='1900-01-01 00:00:00'.
        strSQL = strSQL & "ContractDate ='" & Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InvoHead ='" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "LicenseCode ='" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "OrgCode ='" & G_objService.SB_FormatSQLString(strOrgCode) & "',"
        strSQL = strSQL & "CheckCode ='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "HXIssueType =" & lHXIssueType & ","
        strSQL = strSQL & "WebSite ='" & G_objService.SB_FormatSQLString(strWebSite) & "',"
        strSQL = strSQL & "MTMKPersonNo ='" & G_objService.SB_FormatSQLString(strMTMKPersonNo) & "',"
        strSQL = strSQL & "MTMKDate ='" & Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MTLastPersonNo ='" & G_objService.SB_FormatSQLString(strMTLastPersonNo) & "',"
        strSQL = strSQL & "MTLastDate ='" & Format(dtMTLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CompanyNote ='" & G_objService.SB_FormatSQLString(strCompanyNote) & "',"
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "ContractBeginDate ='" & Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VATNote ='" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & "WMSInFeeGrpNo ='" & G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) & "',"
        strSQL = strSQL & "WMSOutFeeGrpNo ='" & G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) & "',"
        strSQL = strSQL & "WMSStkFeeGrpNo ='" & G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) & "',"
        strSQL = strSQL & "OWNerType =" & lOWNerType & ","
        strSQL = strSQL & "ObjInnerType =" & lObjInnerType & ","
        strSQL = strSQL & "InvoType =" & lInvoType & ","
        strSQL = strSQL & "TaxRateType =" & lTaxRateType & ","
        strSQL = strSQL & "ObjProvinceNo ='" & G_objService.SB_FormatSQLString(strObjProvinceNo) & "',"
        strSQL = strSQL & "ObjAreaNo ='" & G_objService.SB_FormatSQLString(strObjAreaNo) & "',"
        strSQL = strSQL & "IncomeLevel =" & lIncomeLevel & ","
        strSQL = strSQL & "MTAppType =" & lMTAppType & ","
        strSQL = strSQL & "DefLocationNo ='" & G_objService.SB_FormatSQLString(strDefLocationNo) & "',"
        strSQL = strSQL & "ProfitCenterNo ='" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        strSQL = strSQL & "AffiliatedNo ='" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "',"
        strSQL = strSQL & "BRIVEVIOPayType =" & lBRIVEVIOPayType & ","
        strSQL = strSQL & "BankType =" & lBankType & ","
        strSQL = strSQL & "ObjPort =" & lObjPort & ","
        strSQL = strSQL & "CustomsTen ='" & G_objService.SB_FormatSQLString(strCustomsTen) & "',"
        strSQL = strSQL & "QuarantineTen ='" & G_objService.SB_FormatSQLString(strQuarantineTen) & "',"
        strSQL = strSQL & "SocialCredit ='" & G_objService.SB_FormatSQLString(strSocialCredit) & "',"
        strSQL = strSQL & "ManualNo ='" & G_objService.SB_FormatSQLString(strManualNo) & "',"
        strSQL = strSQL & "TradeNations ='" & G_objService.SB_FormatSQLString(strTradeNations) & "',"
        ' The last Set item has no trailing comma, because the Where clause follows directly. A
        ' column appended after it needs a comma added here.
        strSQL = strSQL & "AEOCode ='" & G_objService.SB_FormatSQLString(strAEOCode) & "'"
        ' ObjectNo is used only in the Where clause and is never in the Set list, so an Update
        ' cannot change a row's key. Assigning a different ObjectNo before saving makes the Update
        ' target that other row instead.
        strSQL = strSQL & " Where ObjectNo ='" & G_objService.SB_FormatSQLString(strObjectNo) & "'"

        GetUpdateSQL = strSQL
        Exit Function
    End Function
    '生成insert SQL
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into MTObject ("
        strSQL = strSQL & "ObjectNo,"
        strSQL = strSQL & "RemberCode,"
        strSQL = strSQL & "ObjectNameC,"
        strSQL = strSQL & "ObjectNameE,"
        strSQL = strSQL & "ValidFlag,"
        strSQL = strSQL & "DeleteFlag,"
        strSQL = strSQL & "ObjectType,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "AgentNo,"
        strSQL = strSQL & "Address,"
        strSQL = strSQL & "ZipCode,"
        strSQL = strSQL & "LinkMan1,"
        strSQL = strSQL & "Fax1,"
        strSQL = strSQL & "Tel1,"
        strSQL = strSQL & "EMail1,"
        strSQL = strSQL & "LinkMan2,"
        strSQL = strSQL & "Fax2,"
        strSQL = strSQL & "Tel2,"
        strSQL = strSQL & "EMail2,"
        strSQL = strSQL & "LinkMan3,"
        strSQL = strSQL & "Fax3,"
        strSQL = strSQL & "Tel3,"
        strSQL = strSQL & "EMail3,"
        strSQL = strSQL & "CustomCode,"
        strSQL = strSQL & "City,"
        strSQL = strSQL & "CoutryNo,"
        strSQL = strSQL & "TaxCode,"
        strSQL = strSQL & "ObjectNote,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "SubLevel,"
        strSQL = strSQL & "FatherNo,"
        strSQL = strSQL & "StandarCode,"
        strSQL = strSQL & "SubtractName,"
        strSQL = strSQL & "USDBankName,"
        strSQL = strSQL & "USDBankCode,"
        strSQL = strSQL & "RMBBankName,"
        strSQL = strSQL & "RMBBankCode,"
        strSQL = strSQL & "FreeStockDays,"
        strSQL = strSQL & "FinCode,"
        strSQL = strSQL & "ObjTypeIdx,"
        strSQL = strSQL & "DebitCount,"
        strSQL = strSQL & "DebitPayTotal,"
        strSQL = strSQL & "DebitMin,"
        strSQL = strSQL & "DebitFreeze,"
        strSQL = strSQL & "ClassType,"
        strSQL = strSQL & "DistributeNo,"
        strSQL = strSQL & "BLOriCount,"
        strSQL = strSQL & "BLCopyCount,"
        strSQL = strSQL & "BLIssueType,"
        strSQL = strSQL & "AccPayType,"
        strSQL = strSQL & "GiftType,"
        strSQL = strSQL & "PayObjType,"
        strSQL = strSQL & "OutPutType,"
        strSQL = strSQL & "AccPayMonType,"
        strSQL = strSQL & "AccCutDay,"
        strSQL = strSQL & "AccPayDay,"
        strSQL = strSQL & "FeeSeperate,"
        strSQL = strSQL & "NPNetType,"
        strSQL = strSQL & "NPOwnType,"
        strSQL = strSQL & "SalesRate,"
        strSQL = strSQL & "Sales1No,"
        strSQL = strSQL & "Sales1Rate,"
        strSQL = strSQL & "Sales2No,"
        strSQL = strSQL & "Sales2Rate,"
        strSQL = strSQL & "ContractCode,"
        strSQL = strSQL & "ContractDate,"
        strSQL = strSQL & "InvoHead,"
        strSQL = strSQL & "LicenseCode,"
        strSQL = strSQL & "OrgCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "HXIssueType,"
        strSQL = strSQL & "WebSite,"
        strSQL = strSQL & "MTMKPersonNo,"
        strSQL = strSQL & "MTMKDate,"
        strSQL = strSQL & "MTLastPersonNo,"
        strSQL = strSQL & "MTLastDate,"
        strSQL = strSQL & "CompanyNote,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "ContractBeginDate,"
        strSQL = strSQL & "VATNote,"
        strSQL = strSQL & "WMSInFeeGrpNo,"
        strSQL = strSQL & "WMSOutFeeGrpNo,"
        strSQL = strSQL & "WMSStkFeeGrpNo,"
        strSQL = strSQL & "OWNerType,"
        strSQL = strSQL & "ObjInnerType,"
        strSQL = strSQL & "InvoType,"
        strSQL = strSQL & "TaxRateType,"
        strSQL = strSQL & "ObjProvinceNo,"
        strSQL = strSQL & "ObjAreaNo,"
        strSQL = strSQL & "IncomeLevel,"
        strSQL = strSQL & "MTAppType,"
        strSQL = strSQL & "DefLocationNo,"
        strSQL = strSQL & "ProfitCenterNo,"
        strSQL = strSQL & "AffiliatedNo,"
        strSQL = strSQL & "BRIVEVIOPayType,"
        strSQL = strSQL & "BankType,"
        strSQL = strSQL & "ObjPort,"
        strSQL = strSQL & "CustomsTen,"
        strSQL = strSQL & "QuarantineTen,"
        strSQL = strSQL & "SocialCredit,"
        strSQL = strSQL & "ManualNo,"
        strSQL = strSQL & "TradeNations,"
        ' AEOCode closes the column list without a comma, just before the Values part begins.
        strSQL = strSQL & "AEOCode"
        strSQL = strSQL & ") Values("
        ' ObjectNo is the first value and is taken from strObjectNo. After CopyFromDB or ClearData
        ' it is empty unless the caller has assigned a new number.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNameE) & "',"
        ' Numeric values are appended unquoted, in the same order as their columns, with the same
        ' culture-based text conversion as in GetUpdateSQL.
        strSQL = strSQL & lValidFlag & ","
        strSQL = strSQL & lDeleteFlag & ","
        strSQL = strSQL & lObjectType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAddress) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strZipCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMan1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail1) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMan2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail2) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLinkMan3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFax3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTel3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail3) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCity) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCoutryNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTaxCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lSubLevel & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFatherNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubtractName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDBankName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUSDBankCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"
        strSQL = strSQL & lFreeStockDays & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinCode) & "',"
        strSQL = strSQL & lObjTypeIdx & ","
        strSQL = strSQL & cDebitCount & ","
        strSQL = strSQL & cDebitPayTotal & ","
        strSQL = strSQL & cDebitMin & ","
        strSQL = strSQL & cDebitFreeze & ","
        strSQL = strSQL & lClassType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDistributeNo) & "',"
        strSQL = strSQL & lBLOriCount & ","
        strSQL = strSQL & lBLCopyCount & ","
        strSQL = strSQL & lBLIssueType & ","
        strSQL = strSQL & lAccPayType & ","
        strSQL = strSQL & lGiftType & ","
        strSQL = strSQL & lPayObjType & ","
        strSQL = strSQL & lOutPutType & ","
        strSQL = strSQL & lAccPayMonType & ","
        strSQL = strSQL & lAccCutDay & ","
        strSQL = strSQL & lAccPayDay & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeSeperate) & "',"
        strSQL = strSQL & lNPNetType & ","
        strSQL = strSQL & lNPOwnType & ","
        strSQL = strSQL & cSalesRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSales1No) & "',"
        strSQL = strSQL & cSales1Rate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSales2No) & "',"
        strSQL = strSQL & cSales2Rate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strContractCode) & "',"
        ' Dates use the same quoted yyyy-MM-dd HH:mm:ss text as in GetUpdateSQL, so an unset date
        ' inserts '1900-01-01 00:00:00'.
        strSQL = strSQL & "'" & Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHead) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLicenseCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOrgCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & lHXIssueType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWebSite) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTMKPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMTLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtMTLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) & "',"
        strSQL = strSQL & lOWNerType & ","
        strSQL = strSQL & lObjInnerType & ","
        strSQL = strSQL & lInvoType & ","
        strSQL = strSQL & lTaxRateType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjProvinceNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjAreaNo) & "',"
        strSQL = strSQL & lIncomeLevel & ","
        strSQL = strSQL & lMTAppType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDefLocationNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProfitCenterNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAffiliatedNo) & "',"
        strSQL = strSQL & lBRIVEVIOPayType & ","
        strSQL = strSQL & lBankType & ","
        strSQL = strSQL & lObjPort & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomsTen) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strQuarantineTen) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSocialCredit) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strManualNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTradeNations) & "',"
        ' The last value has no trailing comma, because the closing parenthesis follows on the
        ' next line.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAEOCode) & "'"
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
        Exit Function
    End Function
    '清除属性
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        ' Resetting the status to STS_NEW and ObjectNo to an empty string is what makes a cleared
        ' object save as an Insert. This is the state left by the constructor, by a failed
        ' LoadFromDB and by a successful Delete.
        lObjStatus = SysConst.SysObjStatusConstants.STS_NEW
        strObjectNo = ""
        strRemberCode = ""
        strObjectNameC = ""
        strObjectNameE = ""
        ' Integer fields use -1 as their cleared value, and this -1 is what SaveToDB writes for
        ' any Integer that was never assigned.
        lValidFlag = -1
        lDeleteFlag = -1
        lObjectType = -1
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
        strDepartmentNo = ""
        strClassNo = ""
        lSubLevel = -1
        strFatherNo = ""
        strStandarCode = ""
        strSubtractName = ""
        strUSDBankName = ""
        strUSDBankCode = ""
        strRMBBankName = ""
        strRMBBankCode = ""
        lFreeStockDays = -1
        strFinCode = ""
        lObjTypeIdx = -1
        ' Decimal amounts and rates are cleared to 0 instead of -1.
        cDebitCount = 0
        cDebitPayTotal = 0
        cDebitMin = 0
        cDebitFreeze = 0
        lClassType = -1
        strDistributeNo = ""
        lBLOriCount = -1
        lBLCopyCount = -1
        lBLIssueType = -1
        lAccPayType = -1
        lGiftType = -1
        lPayObjType = -1
        lOutPutType = -1
        lAccPayMonType = -1
        lAccCutDay = -1
        lAccPayDay = -1
        strFeeSeperate = ""
        lNPNetType = -1
        lNPOwnType = -1
        cSalesRate = 0
        strSales1No = ""
        cSales1Rate = 0
        strSales2No = ""
        cSales2Rate = 0
        strContractCode = ""
        ' Date fields are cleared to 1900-01-01 at midnight, parsed from text by CDate. Format
        ' writes this back as 1900-01-01 00:00:00.
        dtContractDate = CDate("1900-01-01")
        strInvoHead = ""
        strLicenseCode = ""
        strOrgCode = ""
        strCheckCode = ""
        lHXIssueType = -1
        strWebSite = ""
        strMTMKPersonNo = ""
        dtMTMKDate = CDate("1900-01-01")
        strMTLastPersonNo = ""
        dtMTLastDate = CDate("1900-01-01")
        strCompanyNote = ""
        strSectionNo = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtContractBeginDate = CDate("1900-01-01")
        strVATNote = ""
        strWMSInFeeGrpNo = ""
        strWMSOutFeeGrpNo = ""
        strWMSStkFeeGrpNo = ""
        lOWNerType = -1
        lObjInnerType = -1
        lInvoType = -1
        lTaxRateType = -1
        strObjProvinceNo = ""
        strObjAreaNo = ""
        lIncomeLevel = -1
        lMTAppType = -1
        strDefLocationNo = ""
        strProfitCenterNo = ""
        strAffiliatedNo = ""
        lBRIVEVIOPayType = -1
        lBankType = -1
        lObjPort = -1
        strCustomsTen = ""
        strQuarantineTen = ""
        strSocialCredit = ""
        strManualNo = ""
        strTradeNations = ""
        ' ErrorMessage is not reset here, so text from earlier failures survives a clear.
        strAEOCode = ""
    End Sub
    '缺省值初始化
    Private Sub SetDefaultNew()
        ' Construction delegates to ClearData so that new objects and cleared objects share one
        ' set of defaults.
        ClearData()
    End Sub
    '改变对象状态
    Private Sub ChangeObjStatus()
        ' Only STS_LOADED moves, to STS_CHANGED. A new object stays STS_NEW however often it is
        ' edited, so its first save is still an Insert. A changed object stays changed. STS_DELETE
        ' is left alone, so SaveToDB keeps refusing it.
        Select Case lObjStatus
            Case SysConst.SysObjStatusConstants.STS_NEW
                '如果是新增
            Case SysConst.SysObjStatusConstants.STS_CHANGED
                '如果已经修改过
            Case SysConst.SysObjStatusConstants.STS_LOADED
                ' After this step, SaveToDB runs GetUpdateSQL, and the status returns to
                ' STS_LOADED only when that Update succeeds.
                lObjStatus = SysConst.SysObjStatusConstants.STS_CHANGED
            Case SysConst.SysObjStatusConstants.STS_DELETE
                '如果已被删除
        End Select
    End Sub
    '检查当前编号在数据库中是否已存在
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        Dim objRC As Recordset

        ' Only the key column is selected, and the result is True as soon as at least one row with
        ' that ObjectNo exists. The rest of the object is not touched.
        objRC = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)
        If objRC.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
    End Function
    '获得日志字符串
    Private Function GetLogString() As String
        Dim strTemp As String
        ' The log text puts the number, RemberCode and Chinese name in the first group, the type
        ' and flags in the second, and the sales, agent and department numbers in the third, each
        ' group ending in |. For example, ObjectNo A01, RemberCode R, name N, type 2, flags 1 and
        ' 0, sales S, agent X and department D produce (Delete Object) -- ObjNo:A01,R,N|
        ' Type=2,1,0| No=S,X,D|. Of the strings, only the agent number is trimmed.
        strTemp = "(Delete Object) -- ObjNo:" & strObjectNo & "," & strRemberCode & "," & strObjectNameC & "|"
        strTemp = strTemp & " Type=" & Trim(CStr(lObjectType)) & "," & Trim(CStr(lValidFlag)) & "," & Trim(CStr(lDeleteFlag)) & "|"
        strTemp = strTemp & " No=" & strSalesNo & "," & Trim(strAgentNo) & "," & strDepartmentNo & "|"
        GetLogString = strTemp
    End Function
End Class
