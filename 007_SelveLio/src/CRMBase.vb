' Keeps one customer record of the CRMBase table in memory and moves it to and from the database
' through the G_objService object that SetService installs. Each column has a private field and a
' property, and a column setter calls ChangeObjStatus only when the value really changes.
' lObjStatus then decides what SaveToDB does: it inserts for 初始化, updates for 已修改 and writes
' nothing for 以保存. LoadFromDB fills the fields from one row and marks them 以保存. CopyFromDB does
' the same but drops the number, so the next save inserts the values under a new number, and
' Delete removes a row after checks on the stored row. GetInsertSQL and GetUpdateSQL turn the
' fields into statement text, ClearData restores the defaults after failed loads and successful
' deletes, and most failures return False with the reason in ErrorMessage.
Imports ADODB
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Typical sequence: construct, call SetService with a connected service, then either
''' LoadFromDB(key), change properties and call SaveToDB to update, or fill the properties of a
''' fresh object and call SaveToDB to insert. One instance holds at most one row at a time, and
''' strCRMBaseNo is the key of that row.
''' </summary>
Public Class CRMBase
  Inherits SysBaseCargo

#Region "=== Private Variable ==="
  ''' <summary>
  ''' Drives SaveToDB. 初始化 means insert, 已修改 means update and 以保存 means nothing to write, while any
  ''' other value, such as 以删除, makes SaveToDB fail. ClearData, LoadFromDB, CopyFromDB, SaveToDB,
  ''' Delete and ChangeObjStatus all assign it, and the ObjStatus setter lets callers assign it
  ''' directly.
  ''' </summary>
  Private lObjStatus As SysObjStatusConstants
  ''' <summary>
  ''' The failure labels append ErrorToString() to whatever text is already here. Only the
  ''' ErrorMessage setter and the fixed-text assignments in the methods replace it, so text from an
  ''' earlier failed call can still lead the message after a later failure.
  ''' </summary>
  Private strErrorMsg As String

  ''' <summary>
  ''' Each field below maps to the CRMBase column of the same name without its type prefix.
  ''' LoadDataFromDB, GetUpdateSQL, GetInsertSQL and ClearData each list all of them, so adding a
  ''' column means editing those four places and adding a property.
  ''' </summary>
  Private strCRMBaseNo As String                                              '客户编号
  Private strRemberCode As String                                            '助记码
  ''' <summary>
  ''' Integer fields like this one are read through SB_MyVal and concatenated into the SQL without
  ''' quotes, so a value of 1 appears as ValidFlag=1 in an UPDATE and as a bare 1 in an INSERT.
  ''' </summary>
  Private lValidFlag As Integer                                               '有效状态取值 
  Private strCRMBaseAltek As String                                       '客户代号
  Private lDiscussStagFlag As Integer                                         '合作阶段
  Private strCRMBaseNameC As String                                       '客户名称(中文)
  Private lCRMBaseBelongFlag As Integer                                       '客户隶属
  Private lCRMBaseSourceFlag As Integer                                       '客户来源
  Private lCRMBaseLevelFlag As Integer                                        '客户等级
  Private lCRMBaseClassFlag As Integer                                     '客户分类
  Private strCRMBaseNameE As String                                       '客户名称(英文)
  Private strMakingPersonNo As String                                       '制单人员
  ''' <summary>
  ''' Date fields default to 1900-01-01 through ClearData, are read through DB_MyDate and are
  ''' written as quoted text in the format yyyy-MM-dd HH:mm:ss.
  ''' </summary>
  Private dtMakingPersonDate As Date                                      '制单日期
  Private strLastPersonNo As String                                       '最后经手人
  Private dtLastDate As Date                                       '最后经手日期
  Private strCRMBaseWebURL As String                                      '客户网址
  Private strProductMain As String                                     '产品主案
  Private strSalesAffiliatedNo As String                                       '主案业务员隶属
  Private strSalesSessionNo As String                                       '主案业务员部门
  Private strSalesNo As String                                       '主案业务员
  Private strCompanyNo As String                                       '所属公司
  Private lApprovalFlag As Integer                                        '审批取值
  Private dtApprovalDate As Date                                      '审批日期
  Private strApprovalPersonNo As String                                       '审批人员
  Private strObjectNo As String                                       '消息号
  Private lStatusFlag As Integer                                       '状态取值
  Private lCRMBaseType As Integer                                       '客户性质
  Private strCRMBaseNote As String                                       '客户简述
  Private strEnterpriseScale As String                                       '企业规模,业务量,营业额等
  Private lCustomerFocus As Integer                                        '客户关注度
  Private strUnifiedsocialCode As String                                       '统一的社会信用代码
  Private strRegisteredCapital As String                                     '注册资本
  Private strBankShow As String                                       '预留笔记0为修改，1已修改
  Private lObjectType As Integer                                        'ObjectType
  Private strStandarCode As String                                       '客户标准编号
  Private lCRMBaseModule As Integer                                      '客户模块
  Private lReviewFlag As Integer                                         '审核取值
  Private strReviewPersonNo As String                                       '审核人员
  Private dtReviewDate As Date                                        '审核日期
  Private strReviewnote As String                                       '审核笔记
  Private strTaxCode As String                                       '税别
  Private strEMail3 As String                                       '客户E-Mail
  Private strRMBBankCode As String                                       '人民帀开户行
  Private strRMBBankName As String                                       '人民币银行名称
  Private lObjectVariable As Integer                                         '可变标志
#End Region

  ''' <summary>
  ''' Every instance starts through ClearData, so a fresh object is in 初始化 with empty strings, zero
  ''' flags and 1900-01-01 dates, and a SaveToDB on it inserts a new row.
  ''' </summary>
  Public Sub New()
    SetDefaultNew()
  End Sub

#Region "=== Public Property ==="

  '  设置可调用的Service
  Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
    ' Every database method in this class goes through G_objService. It is replaced only when the
    ' new service reports a connection, so on False the service already in place stays unchanged.
    If objSvc.DB_IsConnect Then
      G_objService = objSvc
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' The setter accepts any value without checks, which lets a caller force the next SaveToDB. 已修改
  ''' makes it issue an UPDATE keyed by CRMBaseNo, 初始化 makes it INSERT, and 以删除 makes it fail with
  ''' the state error.
  ''' </summary>
  Public Property ObjStatus() As SysObjStatusConstants
    Get
      Return lObjStatus
    End Get
    Set(ByVal Value As SysObjStatusConstants)
      If (lObjStatus <> Value) Then
        lObjStatus = Value
      End If
    End Set
  End Property

  ''' <summary>
  ''' Read this after a method returns False. Because the methods append to the text, assigning an
  ''' empty string here before a call is the way to see only that call's message.
  ''' </summary>
  Public Property ErrorMessage() As String
    Get
      Return strErrorMsg
    End Get
    Set(ByVal Value As String)
      strErrorMsg = Value
    End Set
  End Property

  ''' <summary>
  ''' Unlike the column setters below, this one does not call ChangeObjStatus. Changing the number
  ''' of a 以保存 object leaves it 以保存, so SaveToDB writes nothing. On a 已修改 object the next UPDATE
  ''' targets the row with the new number, because GetUpdateSQL puts strCRMBaseNo in its Where
  ''' clause.
  ''' </summary>
  Public Property CRMBaseNo() As String
    '客户编号
    Get
      Return strCRMBaseNo
    End Get
    Set(ByVal Value As String)
      strCRMBaseNo = Value
    End Set
  End Property

  ''' <summary>
  ''' This is the pattern the column setters share. The value is stored and ChangeObjStatus is
  ''' called only when it differs, so assigning the same text again, for example while a form
  ''' refreshes its controls, keeps a 以保存 object from becoming 已修改 and avoids an UPDATE.
  ''' </summary>
  Public Property RemberCode() As String
    '助记码
    Get
      Return strRemberCode
    End Get
    Set(ByVal Value As String)
      If (strRemberCode <> Value) Then
        strRemberCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Any Integer assigned here is written verbatim into the generated SQL. There is no range check,
  ''' so a value such as -1 is stored as -1.
  ''' </summary>
  Public Property ValidFlag() As Integer
    '有效状态取值 
    Get
      Return lValidFlag
    End Get
    Set(ByVal Value As Integer)
      If (lValidFlag <> Value) Then
        lValidFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseAltek() As String
    '客户代号
    Get
      Return strCRMBaseAltek
    End Get
    Set(ByVal Value As String)
      If (strCRMBaseAltek <> Value) Then
        strCRMBaseAltek = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property DiscussStagFlag() As Integer
    '合作阶段
    Get
      Return lDiscussStagFlag
    End Get
    Set(ByVal Value As Integer)
      If (lDiscussStagFlag <> Value) Then
        lDiscussStagFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseNameC() As String
    '客户名称(中文)
    Get
      Return strCRMBaseNameC
    End Get
    Set(ByVal Value As String)
      If (strCRMBaseNameC <> Value) Then
        strCRMBaseNameC = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseBelongFlag() As Integer
    '客户隶属
    Get
      Return lCRMBaseBelongFlag
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseBelongFlag <> Value) Then
        lCRMBaseBelongFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseSourceFlag() As Integer
    '客户来源
    Get
      Return lCRMBaseSourceFlag
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseSourceFlag <> Value) Then
        lCRMBaseSourceFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseLevelFlag() As Integer
    '客户等级
    Get
      Return lCRMBaseLevelFlag
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseLevelFlag <> Value) Then
        lCRMBaseLevelFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseClassFlag() As Integer
    '客户分类
    Get
      Return lCRMBaseClassFlag
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseClassFlag <> Value) Then
        lCRMBaseClassFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseNameE() As String
    '客户名称(英文)
    Get
      Return strCRMBaseNameE
    End Get
    Set(ByVal Value As String)
      If (strCRMBaseNameE <> Value) Then
        strCRMBaseNameE = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Delete compares the MakingPersonNo stored in the database row against LG_GetParaStr(101), not
  ''' this property. A change here affects who may delete only once SaveToDB has written it, and
  ''' SaveToDB never fills this field itself.
  ''' </summary>
  Public Property MakingPersonNo() As String
    '制单人员
    Get
      Return strMakingPersonNo
    End Get
    Set(ByVal Value As String)
      If (strMakingPersonNo <> Value) Then
        strMakingPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Dates compare by exact value including the time, so a value that differs only by seconds still
  ''' marks a 以保存 object 已修改. A date that was never set goes out as 1900-01-01 00:00:00 on the next
  ''' save.
  ''' </summary>
  Public Property MakingPersonDate() As Date
    '制单日期
    Get
      Return dtMakingPersonDate
    End Get
    Set(ByVal Value As Date)
      If (dtMakingPersonDate <> Value) Then
        dtMakingPersonDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property LastPersonNo() As String
    '最后经手人
    Get
      Return strLastPersonNo
    End Get
    Set(ByVal Value As String)
      If (strLastPersonNo <> Value) Then
        strLastPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' SaveToDB does not set LastPersonNo or LastDate. A caller that wants them to reflect the latest
  ''' edit must assign both before saving.
  ''' </summary>
  Public Property LastDate() As Date
    '最后经手日期
    Get
      Return dtLastDate
    End Get
    Set(ByVal Value As Date)
      If (dtLastDate <> Value) Then
        dtLastDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseWebURL() As String
    '客户网址
    Get
      Return strCRMBaseWebURL
    End Get
    Set(ByVal Value As String)
      If (strCRMBaseWebURL <> Value) Then
        strCRMBaseWebURL = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ProductMain() As String
    '产品主案
    Get
      Return strProductMain
    End Get
    Set(ByVal Value As String)
      If (strProductMain <> Value) Then
        strProductMain = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property SalesAffiliatedNo() As String
    '主案业务员隶属
    Get
      Return strSalesAffiliatedNo
    End Get
    Set(ByVal Value As String)
      If (strSalesAffiliatedNo <> Value) Then
        strSalesAffiliatedNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property SalesSessionNo() As String
    '主案业务员部门
    Get
      Return strSalesSessionNo
    End Get
    Set(ByVal Value As String)
      If (strSalesSessionNo <> Value) Then
        strSalesSessionNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property SalesNo() As String
    '主案业务员
    Get
      Return strSalesNo
    End Get
    Set(ByVal Value As String)
      If (strSalesNo <> Value) Then
        strSalesNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CompanyNo() As String
    '所属公司
    Get
      Return strCompanyNo
    End Get
    Set(ByVal Value As String)
      If (strCompanyNo <> Value) Then
        strCompanyNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' Delete does not check this flag. Only the stored ReviewFlag blocks a delete, so setting
  ''' ApprovalFlag just records the value and marks the object for update.
  ''' </summary>
  Public Property ApprovalFlag() As Integer
    '审批取值
    Get
      Return lApprovalFlag
    End Get
    Set(ByVal Value As Integer)
      If (lApprovalFlag <> Value) Then
        lApprovalFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ApprovalDate() As Date
    '审批日期
    Get
      Return dtApprovalDate
    End Get
    Set(ByVal Value As Date)
      If (dtApprovalDate <> Value) Then
        dtApprovalDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ApprovalPersonNo() As String
    '审批人员
    Get
      Return strApprovalPersonNo
    End Get
    Set(ByVal Value As String)
      If (strApprovalPersonNo <> Value) Then
        strApprovalPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ObjectNo() As String
    '消息号
    Get
      Return strObjectNo
    End Get
    Set(ByVal Value As String)
      If (strObjectNo <> Value) Then
        strObjectNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property StatusFlag() As Integer
    '状态取值
    Get
      Return lStatusFlag
    End Get
    Set(ByVal Value As Integer)
      If (lStatusFlag <> Value) Then
        lStatusFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseType() As Integer
    '客户性质
    Get
      Return lCRMBaseType
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseType <> Value) Then
        lCRMBaseType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseNote() As String
    '客户简述
    Get
      Return strCRMBaseNote
    End Get
    Set(ByVal Value As String)
      If (strCRMBaseNote <> Value) Then
        strCRMBaseNote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property EnterpriseScale() As String
    '企业规模,业务量,营业额等
    Get
      Return strEnterpriseScale
    End Get
    Set(ByVal Value As String)
      If (strEnterpriseScale <> Value) Then
        strEnterpriseScale = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CustomerFocus() As Integer
    '客户关注度
    Get
      Return lCustomerFocus
    End Get
    Set(ByVal Value As Integer)
      If (lCustomerFocus <> Value) Then
        lCustomerFocus = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property UnifiedsocialCode() As String
    '统一的社会信用代码
    Get
      Return strUnifiedsocialCode
    End Get
    Set(ByVal Value As String)
      If (strUnifiedsocialCode <> Value) Then
        strUnifiedsocialCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property RegisteredCapital() As String
    '注册资本
    Get
      Return strRegisteredCapital
    End Get
    Set(ByVal Value As String)
      If (strRegisteredCapital <> Value) Then
        strRegisteredCapital = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property BankShow() As String
    '预留笔记0为修改，1已修改
    Get
      Return strBankShow
    End Get
    Set(ByVal Value As String)
      If (strBankShow <> Value) Then
        strBankShow = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ObjectType() As Integer
    'ObjectType
    Get
      Return lObjectType
    End Get
    Set(ByVal Value As Integer)
      If (lObjectType <> Value) Then
        lObjectType = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property StandarCode() As String
    '客户标准编号
    Get
      Return strStandarCode
    End Get
    Set(ByVal Value As String)
      If (strStandarCode <> Value) Then
        strStandarCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property CRMBaseModule() As Integer
    '客户模块
    Get
      Return lCRMBaseModule
    End Get
    Set(ByVal Value As Integer)
      If (lCRMBaseModule <> Value) Then
        lCRMBaseModule = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' A stored ReviewFlag of exactly 1 makes Delete refuse the row. The check reads the database
  ''' value, so an unsaved change made here has no effect on Delete until SaveToDB writes it.
  ''' </summary>
  Public Property ReviewFlag() As Integer
    '审核取值
    Get
      Return lReviewFlag
    End Get
    Set(ByVal Value As Integer)
      If (lReviewFlag <> Value) Then
        lReviewFlag = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ReviewPersonNo() As String
    '审核人员
    Get
      Return strReviewPersonNo
    End Get
    Set(ByVal Value As String)
      If (strReviewPersonNo <> Value) Then
        strReviewPersonNo = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property ReviewDate() As Date
    '审核日期
    Get
      Return dtReviewDate
    End Get
    Set(ByVal Value As Date)
      If (dtReviewDate <> Value) Then
        dtReviewDate = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property Reviewnote() As String
    '审核笔记
    Get
      Return strReviewnote
    End Get
    Set(ByVal Value As String)
      If (strReviewnote <> Value) Then
        strReviewnote = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property TaxCode() As String
    '税别
    Get
      Return strTaxCode
    End Get
    Set(ByVal Value As String)
      If (strTaxCode <> Value) Then
        strTaxCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property EMail3() As String
    '客户E-Mail
    Get
      Return strEMail3
    End Get
    Set(ByVal Value As String)
      If (strEMail3 <> Value) Then
        strEMail3 = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property RMBBankCode() As String
    '人民帀开户行
    Get
      Return strRMBBankCode
    End Get
    Set(ByVal Value As String)
      If (strRMBBankCode <> Value) Then
        strRMBBankCode = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  Public Property RMBBankName() As String
    '人民币银行名称
    Get
      Return strRMBBankName
    End Get
    Set(ByVal Value As String)
      If (strRMBBankName <> Value) Then
        strRMBBankName = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

  ''' <summary>
  ''' This is the last column of both generated statements, and GetInsertSQL and GetUpdateSQL append
  ''' it with no trailing comma. A new column added after it must also move that comma in both
  ''' functions.
  ''' </summary>
  Public Property ObjectVariable() As Integer
    '可变标志
    Get
      Return lObjectVariable
    End Get
    Set(ByVal Value As Integer)
      If (lObjectVariable <> Value) Then
        lObjectVariable = Value
        ChangeObjStatus()
      End If
    End Set
  End Property

#End Region

#Region "=== Public Function ==="

  ''' <summary>
  ''' Reads one row by number into the fields. An empty argument means reload the current number,
  ''' and with both empty it returns False at once without touching ErrorMessage or the fields. On
  ''' success the object is 以保存 and every field holds the row's value. On any failure ClearData
  ''' empties the object, so a failed reload also loses unsaved edits.
  ''' </summary>
  Public Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
    ' Any runtime error raised here or in the G_objService calls jumps to L1, which clears the
    ' object and appends the error text.
    On Error GoTo L1
    Dim bInit As Boolean

    ' Example: with C001 loaded, LoadFromDB() reloads C001 and discards pending edits, while
    ' LoadFromDB("C002") switches this object to C002 and its status to 以保存.
    If strKey.Length = 0 Then strKey = strCRMBaseNo
    If strKey.Length = 0 Then Return False

    bInit = False
    ' A missing connection sets a fixed message that replaces earlier text. When LoadDataFromDB
    ' returns False because no row matches, no message is set here, and only the appended
    ' ErrorToString() text, if any, explains the failure.
    If G_objService.DB_IsConnect Then
      If LoadDataFromDB(strKey) Then
        '数据装载成功
        strCRMBaseNo = strKey
        ' strCRMBaseNo was already set from the row's trimmed CRMBaseNo, and it is now overwritten
        ' with the key exactly as passed, so later Where clauses and CopyFromDB comparisons use
        ' the caller's text.
        bInit = True
      Else
        GoTo L1
      End If
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    '装载成功, 对象状态为装载
    lObjStatus = SysObjStatusConstants.以保存

    ' Only the success path reaches here, and bInit is True at this point because every other
    ' branch leaves through L1.
    LoadFromDB = bInit
    Exit Function
L1:
    ' ClearData also resets the status to 初始化 and the number to empty. After a failed load, a
    ' SaveToDB call inserts a new row with default values and a newly allocated number instead of
    ' updating anything.
    ClearData()
    strErrorMsg = strErrorMsg & ErrorToString()
    LoadFromDB = False
  End Function

  ''' <summary>
  ''' Loads a row as a template for a new record. After success the fields hold the row's values,
  ''' but the number is empty and the status is 初始化, so the next SaveToDB allocates a number through
  ''' SB_GetNextIndex and inserts. All other columns, including review, approval and maker fields,
  ''' are copied as stored.
  ''' </summary>
  Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
    '从DB解入数据到对象

    If strKey.Length = 0 Then strKey = strCRMBaseNo
    ' An empty key with no current number returns False without a message, as in LoadFromDB.
    If strKey.Length = 0 Then Return False

    '加入高速代码，如果该ID已在内存中，则不再DB拷贝
    If (strKey = strCRMBaseNo) And (lObjStatus = SysObjStatusConstants.以保存) Then
      ' This shortcut applies only when the same key is already loaded and unchanged (以保存). No
      ' database read happens and the fields in memory are kept as they are. Only the number is
      ' cleared and the status changes. An object in 已修改 does not take this path, so its pending
      ' edits are replaced by a reload.
      strCRMBaseNo = ""
      lObjStatus = SysObjStatusConstants.初始化
      CopyFromDB = True
      Exit Function
    End If

    ' Example: CopyFromDB("C002") reads C002, then clears the number, and SaveToDB later inserts
    ' the same values under a new number while the C002 row stays untouched. If the load fails,
    ' LoadFromDB has already run ClearData, so the object is blank and in 初始化.
    If LoadFromDB(strKey) Then
      '清除编号, 作为新对象
      strCRMBaseNo = ""
      lObjStatus = SysObjStatusConstants.初始化
      CopyFromDB = True
    Else
      CopyFromDB = False
    End If

  End Function

  ''' <summary>
  ''' Writes according to lObjStatus and leaves the object 以保存 on success. No audit fields are
  ''' filled here, so the caller sets the maker, last-handler and date properties before saving.
  ''' </summary>
  Public Function SaveToDB() As Boolean
    ' Runtime errors from number allocation, SQL building or execution jump to L1. Unlike in
    ' LoadFromDB, L1 here keeps the fields, so edits survive a failed save and the call can be
    ' repeated.
    On Error GoTo L1
    Dim strSQL As String
    Dim bRet As Boolean

    ' Every branch below needs a connected service, and without one the method fails before it
    ' looks at lObjStatus.
    If G_objService.DB_IsConnect() Then
      '数据库连接
      Select Case lObjStatus
        '根据目前之状态来决定所要采取的动作
        '做排斥性测试,只允许执行初始化或已修改的对象进行Save动作

        Case SysObjStatusConstants.初始化
          '新增状态 增加记录
          If strCRMBaseNo.Length = 0 Then
            '如未指定编号，则系统分配一个编号                   
            strCRMBaseNo = G_objService.SB_GetNextIndex("CRMBase", "CRMBaseNo", "", "")
          End If
          ' The number must be final before GetInsertSQL runs, since it is the first inserted
          ' value. If the insert then fails, the allocated number stays in strCRMBaseNo and the
          ' status stays 初始化, so a retry inserts under that same number instead of asking for
          ' another.
          strSQL = Me.GetInsertSQL


          ' The Boolean result of DB_ExecUpdateSQL is the only success signal used. Its second
          ' argument is False here, as in every database call in this class.
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysObjStatusConstants.以保存
            bRet = True
          Else
            strErrorMsg = "新增数据错误!"
            GoTo L1
          End If
        Case SysObjStatusConstants.已修改
          ' GetUpdateSQL writes every column, not only the changed ones, so this UPDATE replaces
          ' all stored values of the row with the values held in this object.
          strSQL = Me.GetUpdateSQL
          If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            lObjStatus = SysObjStatusConstants.以保存
            bRet = True
          Else
            strErrorMsg = "更新数据错误!"
            GoTo L1
          End If
        ' A 以保存 object counts as already saved, so no SQL runs and the method returns True. The
        ' CRMBaseLog.SaveLog call after the Select still runs for this case, with the same 新增 text
        ' used for inserts and updates.
        Case SysObjStatusConstants.以保存
          bRet = True
        ' 以删除 and any other value end here. The message replaces earlier text before L1 appends
        ' ErrorToString().
        Case Else
          strErrorMsg = "当前对象状态错误!"
          GoTo L1
      End Select

      '' 添加更新记录到LOG
      CRMBaseLog.SaveLog(G_objService, strCRMBaseNo, "新增客户编号ID" & strCRMBaseNo)
    Else
      strErrorMsg = "没有数据库联结!"
      GoTo L1
    End If

    ' bRet is True on every path that reaches this line. Failures leave through L1 and so skip the
    ' log call.
    SaveToDB = bRet
    Exit Function
L1:

    strErrorMsg = strErrorMsg & ErrorToString()
    SaveToDB = False
  End Function

  ''' <summary>
  ''' Removes one row by number, defaulting to the current one, after three checks on the stored
  ''' row. The row must exist, its ReviewFlag must not be 1, and its MakingPersonNo after SB_MyTrim
  ''' must equal LG_GetParaStr(101). The checks use database values, not the in-memory fields, and
  ''' only a completed delete clears this object.
  ''' </summary>
  Public Function Delete(Optional ByVal strKey As String = "") As Boolean
    ' As in SaveToDB, L1 here appends the error text but keeps the fields, so a failed delete
    ' leaves the loaded data in place.
    On Error GoTo L1
    Dim strSQL As String
    Dim bRet As Boolean
    Dim rsTemp As ADODB.Recordset
    If strKey.Length = 0 Then strKey = strCRMBaseNo
    ' Each refusal below returns False with a message that replaces earlier text and leaves the
    ' object's fields and status unchanged.
    If (strKey.Length = 0) Then
      Delete = False
      strErrorMsg = "请输入编号!"
      Exit Function
    End If

    '开始执行删除当前对象所代表的记录
    rsTemp = G_objService.DB_ExecSelectSQL("Select * From CRMBase Where CRMBaseNo = '" & G_objService.SB_FormatSQLString(strKey) & "'", False)
    ' An empty recordset means no row has this number, and only the first row is inspected by the
    ' checks that follow.
    If rsTemp.EOF Then
      '找不到要删的东西了
      Delete = False
      strErrorMsg = "编码错误!"
      Exit Function

    ElseIf G_objService.SB_MyVal(rsTemp.Fields("ReviewFlag").Value) = 1 Then
      ' Reached when SB_MyVal of the stored ReviewFlag equals 1. Other values such as 0 or 2 do
      ' not block the delete.
      Delete = False
      strErrorMsg = "已审核客户不可删除!"
      Exit Function

    ElseIf G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value) <> G_objService.LG_GetParaStr(101) Then
      ' Reached when the stored maker, passed through SB_MyTrim, differs from the string
      ' LG_GetParaStr(101) returns for the current session of the service.
      Delete = False
      strErrorMsg = "非制单人员不可删除!"
      Exit Function

    Else
      If G_objService.DB_IsConnect Then
        ' The key goes through SB_FormatSQLString exactly as in the select above, so both
        ' statements match the same row.
        strSQL = "Delete From CRMBase Where CRMBaseNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"


        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
          ' The status becomes 初始化 here, and ClearData below sets it again. The emptied object can
          ' then be refilled and inserted as a new record.
          lObjStatus = SysObjStatusConstants.初始化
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
    End If
    ' This runs for any key, so deleting a number other than the loaded one still empties this
    ' object.
    ClearData()

    Delete = bRet
    Exit Function
L1:

    strErrorMsg = strErrorMsg & ErrorToString()
    Delete = False
  End Function

#End Region

#Region "=== Private Functions ==="

  ''' <summary>
  ''' Fills every field from the first row of the select, converting text with SB_MyTrim, integers
  ''' with SB_MyVal and dates with DB_MyDate. It returns False both when no row matches and on a
  ''' runtime error. In the error case it reaches L0, appends the message and returns the Boolean
  ''' default False. An error midway leaves the earlier fields already overwritten, which is why
  ''' LoadFromDB calls ClearData on failure.
  ''' </summary>
  Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
    On Error GoTo L0
    Dim rsTemp As ADODB.Recordset
    Dim bInit As Boolean
    ' Only the first row is read. Any further rows with the same number are ignored.
    rsTemp = G_objService.DB_ExecSelectSQL("Select * From CRMBase Where CRMBaseNo = '" & G_objService.SB_FormatSQLString(strKey) & "' ", False)
    If rsTemp.EOF Then
      '没找到
      bInit = False
    Else
      bInit = True
      strCRMBaseNo = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNo").Value)                                     '客户编号
      strRemberCode = G_objService.SB_MyTrim(rsTemp.Fields("RemberCode").Value)                                   '助记码
      lValidFlag = G_objService.SB_MyVal(rsTemp.Fields("ValidFlag").Value)                                        '有效状态取值     
      strCRMBaseAltek = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseAltek").Value)                               '客户代号
      lDiscussStagFlag = G_objService.SB_MyVal(rsTemp.Fields("DiscussStagFlag").Value)                            '合作阶段
      strCRMBaseNameC = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNameC").Value)                               '客户名称(中文)
      lCRMBaseBelongFlag = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseBelongFlag").Value)                        '客户隶属
      lCRMBaseSourceFlag = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseSourceFlag").Value)                        '客户来源
      lCRMBaseLevelFlag = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseLevelFlag").Value)                          '客户等级
      lCRMBaseClassFlag = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseClassFlag").Value)                          '客户分类
      strCRMBaseNameE = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNameE").Value)                               '客户名称(英文)
      strMakingPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("MakingPersonNo").Value)                           '制单人员
      dtMakingPersonDate = G_objService.DB_MyDate(rsTemp.Fields("MakingPersonDate").Value)                        '制单日期
      strLastPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("LastPersonNo").Value)                               '最后经手人
      dtLastDate = G_objService.DB_MyDate(rsTemp.Fields("LastDate").Value)                                        '最后经手日期
      strCRMBaseWebURL = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseWebURL").Value)                             '客户网址
      strProductMain = G_objService.SB_MyTrim(rsTemp.Fields("ProductMain").Value)                                 '产品主案
      strSalesAffiliatedNo = G_objService.SB_MyTrim(rsTemp.Fields("SalesAffiliatedNo").Value)                     '主案业务员隶属
      strSalesSessionNo = G_objService.SB_MyTrim(rsTemp.Fields("SalesSessionNo").Value)                           '主案业务员部门
      strSalesNo = G_objService.SB_MyTrim(rsTemp.Fields("SalesNo").Value)                                         '主案业务员
      strCompanyNo = G_objService.SB_MyTrim(rsTemp.Fields("CompanyNo").Value)                                     '所属公司
      lApprovalFlag = G_objService.SB_MyVal(rsTemp.Fields("ApprovalFlag").Value)                                  '审批取值
      dtApprovalDate = G_objService.DB_MyDate(rsTemp.Fields("ApprovalDate").Value)                                '审批日期
      strApprovalPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("ApprovalPersonNo").Value)                       '审批人员
      strObjectNo = G_objService.SB_MyTrim(rsTemp.Fields("ObjectNo").Value)                                       '消息号
      lStatusFlag = G_objService.SB_MyVal(rsTemp.Fields("StatusFlag").Value)                                      '状态取值
      lCRMBaseType = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseType").Value)                                    '客户性质
      strCRMBaseNote = G_objService.SB_MyTrim(rsTemp.Fields("CRMBaseNote").Value)                                 '客户简述
      strEnterpriseScale = G_objService.SB_MyTrim(rsTemp.Fields("EnterpriseScale").Value)                         '企业规模,业务量,营业额等
      lCustomerFocus = G_objService.SB_MyVal(rsTemp.Fields("CustomerFocus").Value)                                '客户关注度
      strUnifiedsocialCode = G_objService.SB_MyTrim(rsTemp.Fields("UnifiedsocialCode").Value)                     '统一的社会信用代码
      strRegisteredCapital = G_objService.SB_MyTrim(rsTemp.Fields("RegisteredCapital").Value)                     '注册资本
      strBankShow = G_objService.SB_MyTrim(rsTemp.Fields("BankShow").Value)                                       '预留笔记0为修改，1已修改
      lObjectType = G_objService.SB_MyVal(rsTemp.Fields("ObjectType").Value)                                      'ObjectType
      strStandarCode = G_objService.SB_MyTrim(rsTemp.Fields("StandarCode").Value)                                 '客户标准编号
      lCRMBaseModule = G_objService.SB_MyVal(rsTemp.Fields("CRMBaseModule").Value)                                '客户模块
      lReviewFlag = G_objService.SB_MyVal(rsTemp.Fields("ReviewFlag").Value)                                      '审核取值
      strReviewPersonNo = G_objService.SB_MyTrim(rsTemp.Fields("ReviewPersonNo").Value)                           '审核人员
      dtReviewDate = G_objService.DB_MyDate(rsTemp.Fields("ReviewDate").Value)                                    '审核日期
      strReviewnote = G_objService.SB_MyTrim(rsTemp.Fields("Reviewnote").Value)                                   '审核笔记
      strTaxCode = G_objService.SB_MyTrim(rsTemp.Fields("TaxCode").Value)                                         '税别
      strEMail3 = G_objService.SB_MyTrim(rsTemp.Fields("EMail3").Value)                                           '客户E-Mail
      strRMBBankCode = G_objService.SB_MyTrim(rsTemp.Fields("RMBBankCode").Value)                                 '人民帀开户行
      strRMBBankName = G_objService.SB_MyTrim(rsTemp.Fields("RMBBankName").Value)                                 '人民币银行名称
      lObjectVariable = G_objService.SB_MyVal(rsTemp.Fields("ObjectVariable").Value)                              '可变标志
    End If
    ' Return leaves before L0, so the error text is appended only when a statement above raised.
    Return bInit      '成功返回
L0:
    strErrorMsg = strErrorMsg & ErrorToString()
  End Function

  ''' <summary>
  ''' Builds one UPDATE that sets all 44 columns other than CRMBaseNo from the fields, with
  ''' CRMBaseNo in the Where clause. String values go through SB_FormatSQLString inside single
  ''' quotes, integers are concatenated bare, and dates are formatted as yyyy-MM-dd HH:mm:ss. Being
  ''' Friend, it can also be called from elsewhere in the assembly to get the text without executing
  ''' it.
  ''' </summary>
  Friend Function GetUpdateSQL() As String
    Dim strSQL As String = "Update CRMBase Set "

    strSQL = strSQL & "RemberCode='" & G_objService.SB_FormatSQLString(strRemberCode) & "',"                     '助记码
    strSQL = strSQL & "ValidFlag=" & lValidFlag & ","                                                           '有效状态取值     
    strSQL = strSQL & "CRMBaseAltek='" & G_objService.SB_FormatSQLString(strCRMBaseAltek) & "',"                 '客户代号
    strSQL = strSQL & "DiscussStagFlag=" & lDiscussStagFlag & ","                                               '合作阶段
    strSQL = strSQL & "CRMBaseNameC='" & G_objService.SB_FormatSQLString(strCRMBaseNameC) & "',"                 '客户名称(中文)
    strSQL = strSQL & "CRMBaseBelongFlag=" & lCRMBaseBelongFlag & ","                                           '客户隶属
    strSQL = strSQL & "CRMBaseSourceFlag=" & lCRMBaseSourceFlag & ","                                           '客户来源
    strSQL = strSQL & "CRMBaseLevelFlag=" & lCRMBaseLevelFlag & ","                                             '客户等级
    strSQL = strSQL & "CRMBaseClassFlag=" & lCRMBaseClassFlag & ","                                             '客户分类
    strSQL = strSQL & "CRMBaseNameE='" & G_objService.SB_FormatSQLString(strCRMBaseNameE) & "',"                 '客户名称(英文)
    strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"             '制单人员
    ' With the ClearData default this produces MakingPersonDate='1900-01-01 00:00:00', and the
    ' other three date columns are formatted the same way.
    strSQL = strSQL & "MakingPersonDate='" & Format(dtMakingPersonDate, "yyyy-MM-dd HH:mm:ss") & "',"           '制单日期
    strSQL = strSQL & "LastPersonNo='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"                 '最后经手人
    strSQL = strSQL & "LastDate='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"                           '最后经手日期
    strSQL = strSQL & "CRMBaseWebURL='" & G_objService.SB_FormatSQLString(strCRMBaseWebURL) & "',"               '客户网址
    strSQL = strSQL & "ProductMain='" & G_objService.SB_FormatSQLString(strProductMain) & "',"                   '产品主案
    strSQL = strSQL & "SalesAffiliatedNo='" & G_objService.SB_FormatSQLString(strSalesAffiliatedNo) & "',"       '主案业务员隶属
    strSQL = strSQL & "SalesSessionNo='" & G_objService.SB_FormatSQLString(strSalesSessionNo) & "',"             '主案业务员部门
    strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"                           '主案业务员
    strSQL = strSQL & "CompanyNo='" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"                       '所属公司
    strSQL = strSQL & "ApprovalFlag=" & lApprovalFlag & ","                                                     '审批取值
    strSQL = strSQL & "ApprovalDate='" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"                   '审批日期
    strSQL = strSQL & "ApprovalPersonNo='" & G_objService.SB_FormatSQLString(strApprovalPersonNo) & "',"         '审批人员
    strSQL = strSQL & "ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "',"                         '消息号
    strSQL = strSQL & "StatusFlag=" & lStatusFlag & ","                                                         '状态取值
    strSQL = strSQL & "CRMBaseType=" & lCRMBaseType & ","                                                       '客户性质
    strSQL = strSQL & "CRMBaseNote='" & G_objService.SB_FormatSQLString(strCRMBaseNote) & "',"                   '客户简述
    strSQL = strSQL & "EnterpriseScale='" & G_objService.SB_FormatSQLString(strEnterpriseScale) & "',"           '企业规模,业务量,营业额等
    strSQL = strSQL & "CustomerFocus=" & lCustomerFocus & ","                                                   '客户关注度
    strSQL = strSQL & "UnifiedsocialCode='" & G_objService.SB_FormatSQLString(strUnifiedsocialCode) & "',"       '统一的社会信用代码
    strSQL = strSQL & "RegisteredCapital='" & G_objService.SB_FormatSQLString(strRegisteredCapital) & "',"       '注册资本
    strSQL = strSQL & "BankShow='" & G_objService.SB_FormatSQLString(strBankShow) & "',"                         '预留笔记0为修改，1已修改
    strSQL = strSQL & "ObjectType=" & lObjectType & ","                                                         'ObjectType
    strSQL = strSQL & "StandarCode='" & G_objService.SB_FormatSQLString(strStandarCode) & "',"                   '客户标准编号
    strSQL = strSQL & "CRMBaseModule=" & lCRMBaseModule & ","                                                   '客户模块
    strSQL = strSQL & "ReviewFlag=" & lReviewFlag & ","                                                         '审核取值
    strSQL = strSQL & "ReviewPersonNo='" & G_objService.SB_FormatSQLString(strReviewPersonNo) & "',"             '审核人员
    strSQL = strSQL & "ReviewDate='" & Format(dtReviewDate, "yyyy-MM-dd HH:mm:ss") & "',"                       '审核日期
    strSQL = strSQL & "Reviewnote='" & G_objService.SB_FormatSQLString(strReviewnote) & "',"                     '审核笔记
    strSQL = strSQL & "TaxCode='" & G_objService.SB_FormatSQLString(strTaxCode) & "',"                           '税别
    strSQL = strSQL & "EMail3='" & G_objService.SB_FormatSQLString(strEMail3) & "',"                             '客户E-Mail
    strSQL = strSQL & "RMBBankCode='" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"                   '人民帀开户行
    strSQL = strSQL & "RMBBankName='" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"                   '人民币银行名称
    ' There is no comma after this final assignment, and the Where clause that follows starts with
    ' its own leading space.
    strSQL = strSQL & "ObjectVariable=" & lObjectVariable & ""                                                  '可变标志
    strSQL = strSQL & " Where CRMBaseNo= '" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "'"

    Return strSQL
  End Function

  ''' <summary>
  ''' Builds one INSERT that lists all 45 columns and then their 45 values in the same order. The
  ''' two lists are matched only by position, so a column added to one list must be added at the
  ''' same place in the other. Each value is formatted by the same rules as in GetUpdateSQL.
  ''' </summary>
  Friend Function GetInsertSQL() As String
    Dim strSQL As String = "Insert Into CRMBase ("

    strSQL = strSQL & "CRMBaseNo,"                                                                             '客户编号
    strSQL = strSQL & "RemberCode,"                                                                            '助记码
    strSQL = strSQL & "ValidFlag,"                                                                             '有效状态取值
    strSQL = strSQL & "CRMBaseAltek,"                                                                          '客户代号
    strSQL = strSQL & "DiscussStagFlag,"                                                                       '合作阶段
    strSQL = strSQL & "CRMBaseNameC,"                                                                          '客户名称(中文)
    strSQL = strSQL & "CRMBaseBelongFlag,"                                                                     '客户隶属
    strSQL = strSQL & "CRMBaseSourceFlag,"                                                                     '客户来源
    strSQL = strSQL & "CRMBaseLevelFlag,"                                                                      '客户等级
    strSQL = strSQL & "CRMBaseClassFlag,"                                                                      '客户分类
    strSQL = strSQL & "CRMBaseNameE,"                                                                          '客户名称(英文)
    strSQL = strSQL & "MakingPersonNo,"                                                                        '制单人员
    strSQL = strSQL & "MakingPersonDate,"                                                                      '制单日期
    strSQL = strSQL & "LastPersonNo,"                                                                          '最后经手人
    strSQL = strSQL & "LastDate,"                                                                              '最后经手日期
    strSQL = strSQL & "CRMBaseWebURL,"                                                                         '客户网址
    strSQL = strSQL & "ProductMain,"                                                                           '产品主案
    strSQL = strSQL & "SalesAffiliatedNo,"                                                                     '主案业务员隶属
    strSQL = strSQL & "SalesSessionNo,"                                                                        '主案业务员部门
    strSQL = strSQL & "SalesNo,"                                                                               '主案业务员
    strSQL = strSQL & "CompanyNo,"                                                                             '所属公司
    strSQL = strSQL & "ApprovalFlag,"                                                                          '审批取值
    strSQL = strSQL & "ApprovalDate,"                                                                          '审批日期
    strSQL = strSQL & "ApprovalPersonNo,"                                                                      '审批人员
    strSQL = strSQL & "ObjectNo,"                                                                              '消息号
    strSQL = strSQL & "StatusFlag,"                                                                            '状态取值
    strSQL = strSQL & "CRMBaseType,"                                                                           '客户性质
    strSQL = strSQL & "CRMBaseNote,"                                                                           '客户简述
    strSQL = strSQL & "EnterpriseScale,"                                                                       '企业规模,业务量,营业额等
    strSQL = strSQL & "CustomerFocus,"                                                                         '客户关注度
    strSQL = strSQL & "UnifiedsocialCode,"                                                                     '统一的社会信用代码
    strSQL = strSQL & "RegisteredCapital,"                                                                     '注册资本
    strSQL = strSQL & "BankShow,"                                                                              '预留笔记0为修改，1已修改
    strSQL = strSQL & "ObjectType,"                                                                            'ObjectType
    strSQL = strSQL & "StandarCode,"                                                                           '客户标准编号
    strSQL = strSQL & "CRMBaseModule,"                                                                         '客户模块
    strSQL = strSQL & "ReviewFlag,"                                                                            '审核取值
    strSQL = strSQL & "ReviewPersonNo,"                                                                        '审核人员
    strSQL = strSQL & "ReviewDate,"                                                                            '审核日期
    strSQL = strSQL & "Reviewnote,"                                                                            '审核笔记
    strSQL = strSQL & "TaxCode,"                                                                               '税别
    strSQL = strSQL & "EMail3,"                                                                                '客户E-Mail
    strSQL = strSQL & "RMBBankCode,"                                                                           '人民帀开户行
    strSQL = strSQL & "RMBBankName,"                                                                           '人民币银行名称
    strSQL = strSQL & "ObjectVariable"                                                                         '可变标志

    ' From here each line supplies the value for the column at the same position in the list
    ' above, starting with CRMBaseNo.
    strSQL = strSQL & ") Values("
    ' SaveToDB allocates the number before calling this when strCRMBaseNo is empty, so the
    ' inserted key is the one the object keeps afterwards.
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNo) & "',"                                 '客户编号
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRemberCode) & "',"                               '助记码
    strSQL = strSQL & lValidFlag & ","                                                                          '有效状态取值     
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseAltek) & "',"                             '客户代号
    strSQL = strSQL & lDiscussStagFlag & ","                                                                    '合作阶段
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNameC) & "',"                             '客户名称(中文)
    strSQL = strSQL & lCRMBaseBelongFlag & ","                                                                  '客户隶属
    strSQL = strSQL & lCRMBaseSourceFlag & ","                                                                  '客户来源
    strSQL = strSQL & lCRMBaseLevelFlag & ","                                                                   '客户等级
    strSQL = strSQL & lCRMBaseClassFlag & ","                                                                   '客户分类
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNameE) & "',"                             '客户名称(英文)
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"                           '制单人员
    ' Dates are quoted text in the same format as in the UPDATE, so a row inserted and later
    ' updated keeps a consistent representation, for example '1900-01-01 00:00:00' for unset
    ' dates.
    strSQL = strSQL & "'" & Format(dtMakingPersonDate, "yyyy-MM-dd HH:mm:ss") & "',"                           '制单日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"                             '最后经手人
    strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"                                    '最后经手日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseWebURL) & "',"                            '客户网址
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strProductMain) & "',"                              '产品主案
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesAffiliatedNo) & "',"                        '主案业务员隶属
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesSessionNo) & "',"                          '主案业务员部门
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"                                  '主案业务员
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCompanyNo) & "',"                                '所属公司
    strSQL = strSQL & lApprovalFlag & ","                                                                       '审批取值
    strSQL = strSQL & "'" & Format(dtApprovalDate, "yyyy-MM-dd HH:mm:ss") & "',"                                '审批日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strApprovalPersonNo) & "',"                         '审批人员
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectNo) & "',"                                 '消息号
    strSQL = strSQL & lStatusFlag & ","                                                                         '状态取值
    strSQL = strSQL & lCRMBaseType & ","                                                                        '客户性质
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCRMBaseNote) & "',"                              '客户简述
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEnterpriseScale) & "',"                          '企业规模,业务量,营业额等
    strSQL = strSQL & lCustomerFocus & ","                                                                      '客户关注度
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strUnifiedsocialCode) & "',"                        '统一的社会信用代码
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRegisteredCapital) & "',"                        '注册资本
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBankShow) & "',"                                 '预留笔记0为修改，1已修改
    strSQL = strSQL & lObjectType & ","                                                                         'ObjectType
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStandarCode) & "',"                              '客户标准编号
    strSQL = strSQL & lCRMBaseModule & ","                                                                      '客户模块
    strSQL = strSQL & lReviewFlag & ","                                                                         '审核取值
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReviewPersonNo) & "',"                           '审核人员
    strSQL = strSQL & "'" & Format(dtReviewDate, "yyyy-MM-dd HH:mm:ss") & "',"                                 '审核日期
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReviewnote) & "',"                               '审核笔记
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTaxCode) & "',"                                  '税别
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strEMail3) & "',"                                   '客户E-Mail
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankCode) & "',"                              '人民帀开户行
    strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strRMBBankName) & "',"                              '人民币银行名称
    ' The final value has no trailing comma, to match ObjectVariable being the last column in the
    ' list.
    strSQL = strSQL & lObjectVariable & ""                                                                     '可变标志
    strSQL = strSQL & ")"

    Return strSQL
  End Function

#End Region

#Region "=== 通用函数,子函数 ==="

  ''' <summary>
  ''' Resets every field and the status to 初始化: strings to empty, integers to 0 and dates to
  ''' 1900-01-01. It is public, so callers can reuse an object for a new record. The constructor, a
  ''' failed LoadFromDB and a successful Delete also call it.
  ''' </summary>
  Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
    lObjStatus = SysObjStatusConstants.初始化
    strCRMBaseNo = ""                                     '客户编号     
    strRemberCode = ""                                    '助记码
    lValidFlag = 0                                        '有效状态取值 
    strCRMBaseAltek = ""                                     '客户代号
    lDiscussStagFlag = 0                                        '合作阶段
    strCRMBaseNameC = ""                                     '客户名称(中文)
    lCRMBaseBelongFlag = 0                                      '客户隶属
    lCRMBaseSourceFlag = 0                                      '客户来源
    lCRMBaseLevelFlag = 0                                       '客户等级
    lCRMBaseClassFlag = 0                                       '客户分类
    strCRMBaseNameE = ""                                     '客户名称(英文)
    strMakingPersonNo = ""                                     '制单人员
    ' CDate turns this literal into the default date that SaveToDB writes for any date never
    ' assigned, as 1900-01-01 00:00:00.
    dtMakingPersonDate = CDate("1900-01-01")                                      '制单日期
    strLastPersonNo = ""                                     '最后经手人
    dtLastDate = CDate("1900-01-01")                                      '最后经手日期
    strCRMBaseWebURL = ""                                     '客户网址
    strProductMain = ""                                     '产品主案
    strSalesAffiliatedNo = ""                                     '主案业务员隶属
    strSalesSessionNo = ""                                     '主案业务员部门
    strSalesNo = ""                                     '主案业务员
    strCompanyNo = ""                                     '所属公司
    lApprovalFlag = 0                                        '审批取值
    dtApprovalDate = CDate("1900-01-01")                                      '审批日期
    strApprovalPersonNo = ""                                     '审批人员
    strObjectNo = ""                                     '消息号
    lStatusFlag = 0                                        '状态取值
    lCRMBaseType = 0                                        '客户性质
    strCRMBaseNote = ""                                     '客户简述
    strEnterpriseScale = ""                                     '企业规模,业务量,营业额等
    lCustomerFocus = 0                                        '客户关注度
    strUnifiedsocialCode = ""                                     '统一的社会信用代码
    strRegisteredCapital = ""                                   '注册资本
    strBankShow = ""                                     '预留笔记0为修改，1已修改
    lObjectType = 0                                        'ObjectType
    strStandarCode = ""                                     '客户标准编号
    lCRMBaseModule = 0                                        '客户模块
    lReviewFlag = 0                                        '审核取值
    strReviewPersonNo = ""                                     '审核人员
    dtReviewDate = CDate("1900-01-01")                                      '审核日期
    strReviewnote = ""                                     '审核笔记
    strTaxCode = ""                                     '税别
    strEMail3 = ""                                     '客户E-Mail
    strRMBBankCode = ""                                     '人民帀开户行
    strRMBBankName = ""                                     '人民币银行名称
    lObjectVariable = 0                                        '可变标志
  End Sub

  ''' <summary>
  ''' Only the constructor calls this, so a new object's defaults are exactly those of ClearData.
  ''' </summary>
  Private Sub SetDefaultNew()
    ClearData()
  End Sub

  ''' <summary>
  ''' Every column setter calls this after a real change. Only 以保存 moves, to 已修改, which turns the
  ''' next SaveToDB into an UPDATE. 初始化 stays, so a new object edited many times is still inserted.
  ''' 以删除 also stays, so edits alone do not make such an object savable.
  ''' </summary>
  Private Sub ChangeObjStatus()
    Select Case lObjStatus
      Case SysObjStatusConstants.初始化
        '不用处理
      Case SysObjStatusConstants.已修改
        '不用处理
      Case SysObjStatusConstants.以保存
        lObjStatus = SysObjStatusConstants.已修改
      Case SysObjStatusConstants.以删除
        '不用处理
    End Select

  End Sub


#End Region

End Class
