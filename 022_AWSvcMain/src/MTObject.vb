' Holds one row of the MTObject table in private fields, exposes each column as a property, and
' moves that row to and from the database through the service object set by SetService. Each
' property setter stores a differing value and calls ChangeObjStatus, which turns a loaded
' (UNCHANGE) object into a changed one. ClearData resets the fields and puts the status back to
' NEW. SaveToDB uses lObjStatus to choose between an INSERT, an UPDATE or no write, while
' LoadFromDB, CopyFromDB and Delete first read the row by ObjectNo. Because every database method
' goes through G_objService, SetService must succeed before any load, save or delete.
Option Strict Off
Option Explicit On 

Imports ADODB
Imports CalvoBex
''' <summary>
''' G_objService is used by every database method here and assigned in SetService, but it is not
''' declared in this class.
''' </summary>
Public Class MTObject
    Inherits SysBaseCargo
    '-----------------------------------------------------------------
    '系统涉及的方法
    '-----------------------------------------------------------------

    Public Sub New()
        '对象的默认构造函数，设置服务器服务为缺省值
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Accepts the service only when its DB_IsConnect reports a connection; otherwise False is
    ''' returned and G_objService keeps whatever it held before. ClearData takes the default
    ''' department from G_objService. If the service is still unset when the constructor runs
    ''' ClearData, that default is only filled in once ClearData runs again after this call
    ''' succeeds.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        '设置对象的运行服务器和ID
        If objSvc.DB_IsConnect() Then
            ' Keeps the reference passed in, so later loads, saves and deletes all run against
            ' this same service object and its connection.
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
            Exit Function
        End If
    End Function
    '名称：ObjStatus
    '描述：获取或设置当前对象的状态
    '参数：无
    '返回：略

    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            '对象属性返回前检查设置
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            '检查属性设置条件
            If Not (lObjStatus = Value) Then
                '设置属性
                lObjStatus = Value
                ' The status is stored as given. Switching to NEW wipes every field through
                ' ClearData. Setting ObjStatus = C_OSC_NEW is therefore a reset, not a way to save
                ' loaded data as a new record; CopyFromDB keeps the values.
                If lObjStatus = SysConst.SysObjStatusConstants.C_OSC_NEW Then
                    '设置默认的对象状态
                    Call SetDefaultNew()
                End If
            End If
        End Set
    End Property

    '运行过程中的错误信息
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Returns strErrorMsg as the last failing call left it. Some failure paths assign a
            ' new message and then append ErrorToString() text, and others only append. ClearData
            ' never empties this field, so text from an earlier call can still be here after a
            ' later success.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' ObjectNo is the row key. LoadFromDB, Delete, CheckKeyExist and the WHERE clause of
    ''' GetUpdateSQL all match on strObjectNo. The UPDATE never sets ObjectNo, so changing it on a
    ''' loaded object makes the next SaveToDB update the row whose number equals the new value.
    ''' </summary>
    Public Property ObjectNo() As String
        Get
            ObjectNo = strObjectNo
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so assigning "" to
            ' a field that is still Nothing does not count as a change and leaves the status
            ' alone.
            If strObjectNo <> Value Then
                strObjectNo = Value
                ' ChangeObjStatus only moves UNCHANGE to CHANGE, so on a NEW object (for example a
                ' CopyFromDB result) a new number keeps the INSERT path. Setting it to "" there
                ' lets SaveToDB generate a number.
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored in the case the caller typed, but GetInsertSQL and GetUpdateSQL both write it
    ''' upper-cased, so the value in memory can differ in case from the stored row until the next
    ''' load.
    ''' </summary>
    Public Property RemberCode() As String
        Get
            RemberCode = strRemberCode
        End Get
        Set(ByVal Value As String)
            If strRemberCode <> Value Then
                strRemberCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SectionNo() As String
        Get
            SectionNo = strSectionNo
        End Get
        Set(ByVal Value As String)
            If strSectionNo <> Value Then
                strSectionNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetLogString writes this as the third value after ObjNo in the delete log, so the name in
    ''' the log is the one loaded just before the delete.
    ''' </summary>
    Public Property ObjectNameC() As String
        Get
            ObjectNameC = strObjectNameC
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
            ObjectNameE = strObjectNameE
        End Get
        Set(ByVal Value As String)
            If strObjectNameE <> Value Then
                strObjectNameE = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData starts this at 1, not 0. A new object is therefore inserted with ValidFlag=1
    ''' unless the caller assigns another value.
    ''' </summary>
    Public Property ValidFlag() As Integer
        Get
            ValidFlag = lValidFlag
        End Get
        Set(ByVal Value As Integer)
            If lValidFlag <> Value Then
                lValidFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData also defaults this to 1. GetLogString records it in the delete log as the last
    ''' value after Type=, following the object type and ValidFlag.
    ''' </summary>
    Public Property DeleteFlag() As Integer
        Get
            DeleteFlag = lDeleteFlag
        End Get
        Set(ByVal Value As Integer)
            If lDeleteFlag <> Value Then
                lDeleteFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetLogString writes this as the first value after Type= in the delete log, after turning the
    ''' integer into text with Trim.
    ''' </summary>
    Public Property ObjectType() As Integer
        Get
            ObjectType = lObjectType
        End Get
        Set(ByVal Value As Integer)
            If lObjectType <> Value Then
                lObjectType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' In the delete log this follows No=, then come the trimmed agent number and the department.
    ''' </summary>
    Public Property SalesNo() As String
        Get
            SalesNo = strSalesNo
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
            AgentNo = strAgentNo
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
            Address = strAddress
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
            ZipCode = strZipCode
        End Get
        Set(ByVal Value As String)
            If strZipCode <> Value Then
                strZipCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The three contact groups (LinkMan, Fax, Tel and EMail, numbered 1 to 3) are separate
    ''' columns. Nothing here keeps them in step or copies one group into another.
    ''' </summary>
    Public Property LinkMan1() As String
        Get
            LinkMan1 = strLinkMan1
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
            Fax1 = strFax1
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
            Tel1 = strTel1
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
            EMail1 = strEMail1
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
            LinkMan2 = strLinkMan2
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
            Fax2 = strFax2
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
            Tel2 = strTel2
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
            EMail2 = strEMail2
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
            LinkMan3 = strLinkMan3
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
            Fax3 = strFax3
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
            Tel3 = strTel3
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
            EMail3 = strEMail3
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
            CustomCode = strCustomCode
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
            City = strCity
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
            CoutryNo = strCoutryNo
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
            TaxCode = strTaxCode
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
            ObjectNote = strObjectNote
        End Get
        Set(ByVal Value As String)
            If strObjectNote <> Value Then
                strObjectNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When a service is set, ClearData fills this from LG_GetParaStr(100). A new object therefore
    ''' already carries a department, and the setter marks a change only when the caller picks a
    ''' different one.
    ''' </summary>
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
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
            StandarCode = strStandarCode
        End Get
        Set(ByVal Value As String)
            If strStandarCode <> Value Then
                strStandarCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' If this is empty when SaveToDB runs, it is filled from LG_GetParaStr(106) for both the
    ''' INSERT and the UPDATE, so an empty class is never written by SaveToDB.
    ''' </summary>
    Public Property ClassNo() As String
        Get
            ClassNo = strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SubLevel and FatherNo are stored as given. No code here checks that FatherNo names an
    ''' existing row or that the level matches its parent's level.
    ''' </summary>
    Public Property SubLevel() As Integer
        Get
            SubLevel = lSubLevel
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
            FatherNo = strFatherNo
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
            USDBankName = strUSDBankName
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
            USDBankCode = strUSDBankCode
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
            RMBBankName = strRMBBankName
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
            RMBBankCode = strRMBBankCode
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
            SubtractName = strSubtractName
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
            FreeStockDays = lFreeStockDays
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
            FinCode = strFinCode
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
            ObjTypeIdx = lObjTypeIdx
        End Get
        Set(ByVal Value As Integer)
            If lObjTypeIdx <> Value Then
                lObjTypeIdx = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal equality ignores trailing zeros, so assigning 100.00 while 100 is held counts as no
    ''' change and does not move the status.
    ''' </summary>
    Public Property DebitCount() As Decimal
        Get
            DebitCount = cDebitCount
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
            DebitMin = cDebitMin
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
            DebitFreeze = cDebitFreeze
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
            DebitPayTotal = cDebitPayTotal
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
            ClassType = lClassType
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
            DistributeNo = strDistributeNo
        End Get
        Set(ByVal Value As String)
            If strDistributeNo <> Value Then
                strDistributeNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData defaults this to 3 and BLCopyCount to 4. Unless the caller changes them, a new
    ''' object is inserted with those counts.
    ''' </summary>
    Public Property BLOriCount() As Integer
        Get
            BLOriCount = lBLOriCount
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
            BLCopyCount = lBLCopyCount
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
            BLIssueType = lBLIssueType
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
            AccPayType = lAccPayType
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
            GiftType = lGiftType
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
            PayObjType = lPayObjType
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
            OutPutType = lOutPutType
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
            AccPayMonType = lAccPayMonType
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
            AccCutDay = lAccCutDay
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
            AccPayDay = lAccPayDay
        End Get
        Set(ByVal Value As Integer)
            If lAccPayDay <> Value Then
                lAccPayDay = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Handled as one opaque string; nothing in this class parses or checks its contents before
    ''' saving.
    ''' </summary>
    Public Property FeeSeperate() As String
        Get
            FeeSeperate = strFeeSeperate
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
            NPNetType = lNPNetType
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
            NPOwnType = lNPOwnType
        End Get
        Set(ByVal Value As Integer)
            If lNPOwnType <> Value Then
                lNPOwnType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SalesRate, Sales1Rate and Sales2Rate are separate Decimals. Nothing here checks their range
    ''' or their sum.
    ''' </summary>
    Public Property SalesRate() As Decimal
        Get
            SalesRate = cSalesRate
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
            Sales1No = strSales1No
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
            Sales1Rate = cSales1Rate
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
            Sales2No = strSales2No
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
            Sales2Rate = cSales2Rate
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
            ContractCode = strContractCode
        End Get
        Set(ByVal Value As String)
            If strContractCode <> Value Then
                strContractCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date fields start at the fixed default that ClearData assigns through CDate. When saved,
    ''' they are written as quoted text through Format in year-month-day form with a 24-hour time.
    ''' </summary>
    Public Property ContractDate() As Date
        Get
            ContractDate = dtContractDate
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
            InvoHead = strInvoHead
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
            LicenseCode = strLicenseCode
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
            OrgCode = strOrgCode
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
            CheckCode = strCheckCode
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
            HXIssueType = lHXIssueType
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
            WebSite = strWebSite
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
            CompanyNote = strCompanyNote
        End Get
        Set(ByVal Value As String)
            If strCompanyNote <> Value Then
                strCompanyNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' On an INSERT, SaveToDB fills this field and MTMKDate only when the creator is empty. A
    ''' creator set here, or kept by CopyFromDB, goes into the new row as it is, together with
    ''' whatever MTMKDate the object holds.
    ''' </summary>
    Public Property MTMKPersonNo() As String
        Get
            MTMKPersonNo = strMTMKPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTMKPersonNo <> Value Then
                strMTMKPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The UPDATE writes this field back as held, so editing it on a loaded object changes the
    ''' stored creation time. When SaveToDB sets it from Now, the fractional seconds are dropped by
    ''' the save format.
    ''' </summary>
    Public Property MTMKDate() As Date
        Get
            MTMKDate = dtMTMKDate
        End Get
        Set(ByVal Value As Date)
            If dtMTMKDate <> Value Then
                dtMTMKDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Neither the INSERT nor the UPDATE writes this field; both use LG_GetParaStr(101) instead.
    ''' SaveToDB does not copy that value back, so after a save this property still shows what was
    ''' last loaded.
    ''' </summary>
    Public Property MTLastPersonNo() As String
        Get
            MTLastPersonNo = strMTLastPersonNo
        End Get
        Set(ByVal Value As String)
            If strMTLastPersonNo <> Value Then
                strMTLastPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Also not used on save: the SQL takes SB_GetTimeNow, and this field keeps the loaded time
    ''' until the next LoadFromDB.
    ''' </summary>
    Public Property MTLastDate() As Date
        Get
            MTLastDate = dtMTLastDate
        End Get
        Set(ByVal Value As Date)
            If dtMTLastDate <> Value Then
                dtMTLastDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date equality compares down to ticks, so a value that differs only in milliseconds counts as
    ''' a change. Those milliseconds are lost anyway, because Format writes whole seconds.
    ''' </summary>
    Public Property MakingDate() As Date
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

    Public Property MakingPersonNo() As String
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

    Public Property ContractBeginDate() As Date
        Get
            ContractBeginDate = dtContractBeginDate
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
            VATNote = lVATNote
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
            WMSInFeeGrpNo = strWMSInFeeGrpNo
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
            WMSOutFeeGrpNo = strWMSOutFeeGrpNo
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
            WMSStkFeeGrpNo = strWMSStkFeeGrpNo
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
            OWNerType = lOWNerType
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
            ObjInnerType = lObjInnerType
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
            InvoType = lInvoType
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
            TaxRateType = lTaxRateType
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
            ObjProvinceNo = strObjProvinceNo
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
            ObjAreaNo = strObjAreaNo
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
            IncomeLevel = cIncomeLevel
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
            MTAppType = lMTAppType
        End Get
        Set(ByVal Value As Integer)
            If lMTAppType <> Value Then
                lMTAppType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DefLocationNo() As String
        Get
            DefLocationNo = strDefLocationNo
        End Get
        Set(ByVal Value As String)
            If strDefLocationNo <> Value Then
                strDefLocationNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ProfitCenterNo() As String
        Get
            ProfitCenterNo = strProfitCenterNo
        End Get
        Set(ByVal Value As String)
            If strProfitCenterNo <> Value Then
                strProfitCenterNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AffiliatedNo() As String
        Get
            AffiliatedNo = strAffiliatedNo
        End Get
        Set(ByVal Value As String)
            If strAffiliatedNo <> Value Then
                strAffiliatedNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' ClearData sets this to -1 rather than 0, so a new object saves ObjPort=-1 unless the caller
    ''' assigns another value.
    ''' </summary>
    Public Property ObjPort() As Integer
        Get
            ObjPort = lObjPort
        End Get
        Set(ByVal Value As Integer)
            If lObjPort <> Value Then
                lObjPort = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomsTen() As String
        Get
            CustomsTen = strCustomsTen
        End Get
        Set(ByVal Value As String)
            If strCustomsTen <> Value Then
                strCustomsTen = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property QuarantineTen() As String
        Get
            QuarantineTen = strQuarantineTen
        End Get
        Set(ByVal Value As String)
            If strQuarantineTen <> Value Then
                strQuarantineTen = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property SocialCredit() As String
        Get
            SocialCredit = strSocialCredit
        End Get
        Set(ByVal Value As String)
            If strSocialCredit <> Value Then
                strSocialCredit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ManualNo() As String
        Get
            ManualNo = strManualNo
        End Get
        Set(ByVal Value As String)
            If strManualNo <> Value Then
                strManualNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TradeNations() As String
        Get
            TradeNations = strTradeNations
        End Get
        Set(ByVal Value As String)
            If strTradeNations <> Value Then
                strTradeNations = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AEOCode() As String
        Get
            AEOCode = strAEOCode
        End Get
        Set(ByVal Value As String)
            If strAEOCode <> Value Then
                strAEOCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WHType() As Integer
        Get
            WHType = lWHType
        End Get
        Set(ByVal Value As Integer)
            If lWHType <> Value Then
                lWHType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property Invoicelimit() As Integer
        Get
            Invoicelimit = lInvoicelimit
        End Get
        Set(ByVal Value As Integer)
            If lInvoicelimit <> Value Then
                lInvoicelimit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MonitorType() As Integer
        Get
            MonitorType = lMonitorType
        End Get
        Set(ByVal Value As Integer)
            If lMonitorType <> Value Then
                lMonitorType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    '对象的公共属性
    '运行过程中的错误信息（strErrorMsg）通过ErrorMessage返回
    '-----------------------------------------------------------------
    '对象的私有变量、接口变量
    '-----------------------------------------------------------------
    '默认的状态
    Private lObjStatus As SysConst.SysObjStatusConstants
    '错误信息
    Private strErrorMsg As String
    '字段变量

    Private strObjectNo As String            '客户编号
    Private strRemberCode As String          '助记码
    Private strObjectNameC As String         '中文名称
    Private strObjectNameE As String         '英文名称
    Private lValidFlag As Integer            '有效标志
    Private lDeleteFlag As Integer           '删除标志
    Private lObjectType As Integer           '客户性质
    '客户性质=2 客户；3 港口
    '客户性质=0地址；客户性质=1人员
    Private strSalesNo As String             '销售编号
    Private strAgentNo As String             '航无代理人编号，Agent 国外代理，类型＝1
    Private strAddress As String             '地址
    Private strZipCode As String             '邮编
    Private strLinkMan1 As String            '客户联系人１
    Private strFax1 As String                '联系人１传真
    Private strTel1 As String                '联系人电话
    Private strEMail1 As String              '联系人电子邮件
    Private strLinkMan2 As String            '客户联系人２
    Private strFax2 As String                '联系人2传真
    Private strTel2 As String                '联系人2电话
    Private strEMail2 As String              '联系人2电子邮件
    Private strLinkMan3 As String            '客户联系人3
    Private strFax3 As String                '联系人3传真
    Private strTel3 As String                '联系人3电话
    Private strEMail3 As String              '联系人3电子邮件
    Private strCustomCode As String          '客户海关代码
    Private strCity As String                '所在城市，客户性质=0时表示所在的国家
    Private strCoutryNo As String            '所在国家编号
    Private strTaxCode As String             '纳税人识别号
    Private strObjectNote As String          '说明
    Private strDepartmentNo As String        '操作部门
    Private strStandarCode As String         '标准代码
    Private strClassNo As String             '所属分类，与分类表对应
    Private lSubLevel As Integer             '节点层次
    Private strFatherNo As String            '父节点编号
    Private strUSDBankName As String         '美元银行的名称
    Private strUSDBankCode As String         '美元银行账户
    Private strRMBBankName As String         '人民币银行的名称
    Private strRMBBankCode As String         '人民币银行账户
    Private strSubtractName As String        '中文银行名称（美元和人民币不同的情况）
    Private lFreeStockDays As Integer        '免租期天数
    Private strFinCode As String             '客户资金代码
    Private lObjTypeIdx As Integer           '客户类型分类
    Private cDebitCount As Decimal        '总欠款数
    Private cDebitMin As Decimal          '最小欠款数，低于此数则不接单
    Private cDebitFreeze As Decimal       '欠款冻结线，高于此数则不收支
    Private cDebitPayTotal As Decimal     '欠款付接单订金比率
    Private lClassType As Integer            '客户分类；0=普通客户
    Private strDistributeNo As String        '销售分配表编号
    Private lBLOriCount As Integer           '提单正本数量
    Private lBLCopyCount As Integer          '提单副本数量
    Private lBLIssueType As Integer          '提单签发类型
    Private lAccPayType As Integer           '费用付款方式
    Private lGiftType As Integer             '旅游券方式
    Private lPayObjType As Integer           '结算方
    Private lOutPutType As Integer           '输出类型
    Private lAccPayMonType As Integer        '帐单月份处理方式
    Private lAccCutDay As Integer            '操作截单天数
    Private lAccPayDay As Integer            '费用客户付款天数
    Private strFeeSeperate As String         '费用拆分设置
    Private lNPNetType As Integer            '进口分单类型（净货 1 or  毛货 2 or  自动分仓单分账单 3）
    Private lNPOwnType As Integer            '进口分单所属分仓
    Private cSalesRate As Decimal         '销售提成比例
    Private strSales1No As String            '二级销售编号
    Private cSales1Rate As Decimal        '二级销售提成比例
    Private strSales2No As String            '三级销售编号
    Private cSales2Rate As Decimal        '三级销售提成比例
    Private strContractCode As String        '合同号
    Private dtContractDate As Date          '合同到期日期
    Private strInvoHead As String            '发票抬头
    Private strLicenseCode As String         '工商营业执照
    Private strOrgCode As String             '组织机构代码
    Private strCheckCode As String           '审查项目
    Private lHXIssueType As Integer          '汇讯单历史记录，0=不记录；1打印时记录
    Private strWebSite As String             'Webside 网址
    Private strCompanyNote As String         '备注
    Private strMTMKPersonNo As String        '创建人员
    ''' <summary>
    ''' In VB, DateTime and Date name the same type, so mixing the two declarations among the date
    ''' fields has no effect on storage or comparison.
    ''' </summary>
    Private dtMTMKDate As DateTime        '创建时间
    Private strMTLastPersonNo As String      '最后修改人员
    Private dtMTLastDate As Date          '最后修改时间
    Private strSectionNo As String           '操作部分
    Private dtMakingDate As DateTime         '客户资质Making日期
    Private strMakingPersonNo As String      '客户资质Making负责人
    Private dtContractBeginDate As DateTime  '合同开始生效日期
    Private lVATNote As Integer              '打单时是否显示VAT字段,0=不显示,1=显示
    Private strWMSInFeeGrpNo As String       '应用仓储入库费用组编号,用于创建仓储费用时初始化此数据
    Private strWMSOutFeeGrpNo As String      '应用仓储出库费用组编号
    Private strWMSStkFeeGrpNo As String      '应用仓储月度费用出库费用组编号
    Private lOWNerType As Integer            '所有者类型:0=自己,1=外部客户,2=出口业务客户
    Private lObjInnerType As Integer         '客户性质(0-未定义,1-客户,2-仓储客户,3-代理,4-航运公司,5-保险,6-卡车公司,7-外仓)
    Private lInvoType As Integer             '发票类型
    Private lTaxRateType As Integer          '税率字段(0-未定义,1-tel,2-GST,3-VAT)
    Private strObjProvinceNo As String       '对象所属省份
    Private strObjAreaNo As String           '客户所属区域
    Private cIncomeLevel As Decimal       '客户收入级别
    Private lMTAppType As Integer            '客户申请类型(0-标准,1-短跑,2-长跑,3-2个月,4-3个月,5-半年)
    Private strDefLocationNo As String       '发票抬头所属机构编号
    Private strProfitCenterNo As String      '利润中心编号
    Private strAffiliatedNo As String        '从属客户编号
    Private lObjPort As Integer              '客户所属仓库，默认为-1
    Private strCustomsTen As String          '海关税单号
    Private strQuarantineTen As String       '检疫税单号
    Private strSocialCredit As String        '社会信用登记号
    Private strManualNo As String            '操作手册号
    Private strTradeNations As String        '主要交易国别
    Private strAEOCode As String             'AEO高级认证企业号
    Private lWHType As Integer               '仓库存储类型
    Private lInvoicelimit As Integer         '是否录入开票资料(1-是,0-否)
    Private lMonitorType As Integer          '是否定时监控客户申请(1-是,0-否)

    ''' <summary>
    ''' Replaces every field with the row whose ObjectNo is strKey, or the current ObjectNo when
    ''' strKey is empty, and marks the object UNCHANGE. A missing row, no connection or a runtime
    ''' error jumps to L1, which runs ClearData. A failed load therefore wipes whatever the object
    ''' held before and leaves it NEW with an empty ObjectNo.
    ''' </summary>
    Public Overloads Function LoadFromDB(Optional ByVal strKey As String = "") As Boolean
        '功能：
        '从数据库装载对象状态
        '返回值：成功 - true; 不成功 - false

        '定义局部变量
        Dim blnGet As Boolean

        ' Any runtime error below, including a call on an unset G_objService, lands in L1 and
        ' clears the object.
        On Error GoTo L1

        ' With the empty default, LoadFromDB() reloads the current row and drops unsaved edits,
        ' because the status goes back to UNCHANGE.
        If strKey = "" Then
            strKey = strObjectNo
        End If

        ' This exit returns False without touching the fields or strErrorMsg, so an empty new
        ' object stays exactly as it is.
        If strKey = "" Then
            '如果没有指定装载关键字,而当前对象状态为新对象,则退出
            Exit Function
        End If

        blnGet = False
        If G_objService.DB_IsConnect() = True Then
            ' LoadDataFromDB does not read the ObjectNo column, so the key is taken from strKey
            ' exactly as the caller passed it, including its case.
            If LoadDataFromDB(strKey) = True Then
                strObjectNo = strKey
                blnGet = True
            Else
                ' A missing row sets no message of its own, so L1 only appends ErrorToString()
                ' text to whatever strErrorMsg already held.
                GoTo L1
            End If
        Else
            ' The fields are cleared on this path too, even though nothing was read, because L1
            ' always runs ClearData.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' LoadDataFromDB fills the private fields directly and skips the setters, so the status
        ' has to be set here by hand.
        lObjStatus = SysConst.SysObjStatusConstants.C_OSC_UNCHANGE
        LoadFromDB = blnGet

        Exit Function

L1:
        ' ClearData also sets the status to NEW, so a SaveToDB right after a failed load would
        ' take the INSERT path with default values.
        Call ClearData()
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Produces a NEW object holding the values of an existing row, ready to be saved under another
    ''' number. The only difference from LoadFromDB is the final status, which makes SaveToDB
    ''' insert. The source row's ObjectNo, creator and creation date stay in the fields.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal strKey As String = "") As Boolean
        '功能：
        '从数据库装载对象状态到一个新的对象
        '返回值：成功 - true; 不成功 - false

        If strKey = "" Then
            strKey = strObjectNo
        End If

        If strKey = "" Then
            '如果没有指定装载关键字,而当前对象状态为新对象,则退出
            CopyFromDB = False
            Exit Function
        End If

        ' A match is only short-cut when the status is UNCHANGE. An object in CHANGE status with
        ' the same key is reloaded below, which drops its unsaved edits before it becomes NEW.
        If strKey = strObjectNo And lObjStatus = SysConst.SysObjStatusConstants.C_OSC_UNCHANGE Then
            '新关键字与当前关键字相同,而且当前对象的状态为正常装载状态,则仅修改状态为新状态
            lObjStatus = SysConst.SysObjStatusConstants.C_OSC_NEW
            CopyFromDB = True
            Exit Function
        End If


        ' If the load fails, LoadFromDB's L1 has already cleared the object, so on False the
        ' fields are empty rather than the previous values.
        If LoadFromDB(strKey) Then
            ' Example trace: CopyFromDB("A0001"), then ObjectNo = "". The status stays NEW,
            ' because ChangeObjStatus ignores NEW. SaveToDB then generates a fresh number and
            ' inserts a copy of A0001 under it.
            lObjStatus = SysConst.SysObjStatusConstants.C_OSC_NEW
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus. NEW inserts after filling defaults and checking
    ''' the key; CHANGE updates the row matched by strObjectNo; UNCHANGE writes nothing and still
    ''' returns True; any other status fails. A successful write sets UNCHANGE, so a second call
    ''' with no edits does no database work.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        '将对象的状态存入数据库
        '返回:
        '  成功-true, 失败-false

        '定义局部变量
        Dim strSQL As String

        ' Unlike LoadFromDB, L1 here does not clear the fields, so a failed save keeps the
        ' caller's edits and the status for a retry.
        On Error GoTo L1

        ' The connection is checked on every call, so a dropped connection fails with a message
        ' before any defaults are filled in.
        If G_objService.DB_IsConnect() = True Then
            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.C_OSC_NEW

                    ' Defaults are filled in before the key check. Even a save rejected as a
                    ' duplicate therefore leaves ClassNo, the generated ObjectNo and the creator
                    ' set on the object.
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    ' SB_GetNextIndex is given the table and field names from
                    ' MT_GetMaintainFieldName, an extra filter clause that limits it to
                    ' five-character ObjectNo values, and a starting value. A number entered by
                    ' the caller skips this step.
                    If strObjectNo.Length = 0 Then
                        strObjectNo = G_objService.SB_GetNextIndex(G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.C_MTC_OBJECT, 0), G_objService.MT_GetMaintainFieldName(SysConst.MaintainTypeConstants.C_MTC_OBJECT, 1), "And LEN(ObjectNo)=5", "00001")
                    End If

                    ' The creator and creation time are filled only when the creator is empty. A
                    ' creator carried over by CopyFromDB also keeps the source's creation time.
                    If strMTMKPersonNo.Length = 0 Then
                        strMTMKPersonNo = G_objService.LG_GetParaStr(101)
                        dtMTMKDate = Now
                    End If

                    ' An existing row with this number stops the insert with an error message, and
                    ' the status stays NEW. This is also what rejects a CopyFromDB result saved
                    ' without a new ObjectNo. The key is set to upper case first, as the INSERT
                    ' stores it.
                    strObjectNo = UCase(strObjectNo)
                    ' CheckKeyExist has no error handler of its own, so a failing query inside it
                    ' lands in this method's L1 and the status stays NEW.
                    If CheckKeyExist(strObjectNo) = True Then
                        SaveToDB = False
                        strErrorMsg = "保存失败: 当前编号的记录已经存在!"
                        Exit Function
                    End If

                    '新对象
                    strSQL = GetInsertSQL()
                    ' A statement that fails, or a runtime error, reaches L1 and makes SaveToDB
                    ' return False. In that case the status below is never set, so a retry issues
                    ' the same INSERT again.
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1

                    ' Only a successful INSERT changes the status. From now on strObjectNo matches
                    ' the inserted row, so later edits mark CHANGE and go through the UPDATE.
                    lObjStatus = SysConst.SysObjStatusConstants.C_OSC_UNCHANGE
                    SaveToDB = True
                Case SysConst.SysObjStatusConstants.C_OSC_CHANGE
                    '修改对象

                    If strClassNo.Length = 0 Then
                        ' The same ClassNo default applies on update, so clearing ClassNo on a
                        ' loaded object saves the parameter value rather than an empty string.
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If

                    strSQL = GetUpdateSQL()
                    If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then strErrorMsg = "保存数据错误!" : GoTo L1

                    lObjStatus = SysConst.SysObjStatusConstants.C_OSC_UNCHANGE
                    SaveToDB = True
                ' Returning True without writing means the result alone does not tell a caller
                ' whether a statement ran.
                Case SysConst.SysObjStatusConstants.C_OSC_UNCHANGE

                    '对象状态正常，不用存盘
                    SaveToDB = True
                ' Reached for C_OSC_DELETE or any other value set through ObjStatus. Nothing is
                ' written and the status stays as it was.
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
        ' A message assigned just before the jump comes first, followed by the text of
        ' ErrorToString().
        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the row for strKey, or for the current ObjectNo when strKey is empty, and then
    ''' clears the object. It first loads that row with LoadFromDB, which replaces the current
    ''' fields. For example, Delete("A0002") on an object holding A0001 loses A0001's values whether
    ''' or not the delete succeeds.
    ''' </summary>
    Public Function Delete(Optional ByVal strKey As String = "") As Boolean
        '功能:
        '删除strKey对应的记录,删除之后,当前记录将被清除
        '返回:
        '  成功-true, 失败-false

        '定义局部变量
        Dim strSQL As String
        Dim blnGet As Boolean
        ' L1 here keeps the state the failed step left behind: cleared after a failed load, or
        ' holding the loaded row after a failed delete statement.
        On Error GoTo L1

        If strKey = "" Then
            strKey = strObjectNo
        End If

        ' Unlike LoadFromDB, an empty key here sets a message before returning False.
        If strKey = "" Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        blnGet = False

        If G_objService.DB_IsConnect() = True Then

            ' The load both proves that the row exists and supplies the values that GetLogString
            ' writes to the log after the delete.
            If LoadFromDB(strKey) = True Then

                ' The row is matched with the same formatted, quoted key that the load just used,
                ' so exactly the loaded row is targeted.
                strSQL = "Delete MTObject "
                strSQL = strSQL & "Where ObjectNo= '" & G_objService.SB_FormatSQLString(strKey) & "'"

                If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                    '状态标志
                    lObjStatus = SysConst.SysObjStatusConstants.C_OSC_NEW
                    ' The log entry is built from the loaded fields, so it has to be written
                    ' before ClearData runs below; clearing first would log empty values.
                    blnGet = True

                    '写删除日志 
                    G_objService.LG_WriteToLog(GetLogString, 0)
                Else
                    ' If the delete statement fails, the object keeps the values just loaded with
                    ' UNCHANGE status, because L1 here does not call ClearData.
                    strErrorMsg = "删除数据错误!"
                    GoTo L1
                End If
            Else
                ' This assignment replaces whatever LoadFromDB appended to strErrorMsg, so only
                ' this text plus ErrorToString() remain. LoadFromDB has already cleared the fields
                ' on this path.
                strErrorMsg = "装载数据错误!"
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        '清空当前数据
        ClearData()
        ' ClearData runs only on success, after the row is gone and the log is written, and leaves
        ' the object NEW with its default values.
        Delete = blnGet

        Exit Function

L1:
        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
    End Function

    '内部函数
    Private Function LoadDataFromDB(ByVal strKey As String) As Boolean
        ' This stays Nothing if DB_ExecSelectSQL raises an error, which is why L0 checks for
        ' Nothing before closing it.
        Dim objRecord As ADODB.Recordset

        On Error GoTo L0

        ' Selects every column for the key. The row is then read by column name, so each column
        ' named below must exist in the table or the read raises an error into L0.
        objRecord = G_objService.DB_ExecSelectSQL("Select * From MTObject Where ObjectNo = " & "'" & G_objService.SB_FormatSQLString(strKey) & "'", False)
        ' An empty result is not treated as an error: the recordset is closed and False is
        ' returned with strErrorMsg unchanged.
        If objRecord.EOF Then
            LoadDataFromDB = False
            objRecord.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If

        ' String columns go through SB_MyTrim, numeric ones through SB_MyVal and dates through
        ' DB_MyDate. With Option Strict Off, the results are converted implicitly to each field's
        ' declared type.
        strRemberCode = G_objService.SB_MyTrim(objRecord.Fields("RemberCode").Value)
        strObjectNameC = G_objService.SB_MyTrim(objRecord.Fields("ObjectNameC").Value)
        strObjectNameE = G_objService.SB_MyTrim(objRecord.Fields("ObjectNameE").Value)
        lValidFlag = G_objService.SB_MyVal(objRecord.Fields("ValidFlag").Value)
        lDeleteFlag = G_objService.SB_MyVal(objRecord.Fields("DeleteFlag").Value)
        lObjectType = G_objService.SB_MyVal(objRecord.Fields("ObjectType").Value)
        strSalesNo = G_objService.SB_MyTrim(objRecord.Fields("SalesNo").Value)
        strAgentNo = G_objService.SB_MyTrim(objRecord.Fields("AgentNo").Value)
        strAddress = G_objService.SB_MyTrim(objRecord.Fields("Address").Value)
        strZipCode = G_objService.SB_MyTrim(objRecord.Fields("ZipCode").Value)
        strLinkMan1 = G_objService.SB_MyTrim(objRecord.Fields("LinkMan1").Value)
        strFax1 = G_objService.SB_MyTrim(objRecord.Fields("Fax1").Value)
        strTel1 = G_objService.SB_MyTrim(objRecord.Fields("Tel1").Value)
        strEMail1 = G_objService.SB_MyTrim(objRecord.Fields("EMail1").Value)
        strLinkMan2 = G_objService.SB_MyTrim(objRecord.Fields("LinkMan2").Value)
        strFax2 = G_objService.SB_MyTrim(objRecord.Fields("Fax2").Value)
        strTel2 = G_objService.SB_MyTrim(objRecord.Fields("Tel2").Value)
        strEMail2 = G_objService.SB_MyTrim(objRecord.Fields("EMail2").Value)
        strLinkMan3 = G_objService.SB_MyTrim(objRecord.Fields("LinkMan3").Value)
        strFax3 = G_objService.SB_MyTrim(objRecord.Fields("Fax3").Value)
        strTel3 = G_objService.SB_MyTrim(objRecord.Fields("Tel3").Value)
        strEMail3 = G_objService.SB_MyTrim(objRecord.Fields("EMail3").Value)
        strCustomCode = G_objService.SB_MyTrim(objRecord.Fields("CustomCode").Value)
        strCity = G_objService.SB_MyTrim(objRecord.Fields("City").Value)
        strCoutryNo = G_objService.SB_MyTrim(objRecord.Fields("CoutryNo").Value)
        strTaxCode = G_objService.SB_MyTrim(objRecord.Fields("TaxCode").Value)
        strObjectNote = G_objService.SB_MyTrim(objRecord.Fields("ObjectNote").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRecord.Fields("DepartmentNo").Value)
        strStandarCode = G_objService.SB_MyTrim(objRecord.Fields("StandarCode").Value)
        ' ClassNo is loaded as stored; SaveToDB supplies a default only if this comes back empty.
        strClassNo = G_objService.SB_MyTrim(objRecord.Fields("ClassNo").Value)
        lSubLevel = G_objService.SB_MyVal(objRecord.Fields("SubLevel").Value)
        strFatherNo = G_objService.SB_MyTrim(objRecord.Fields("FatherNo").Value)
        strUSDBankName = G_objService.SB_MyTrim(objRecord.Fields("USDBankName").Value)
        strUSDBankCode = G_objService.SB_MyTrim(objRecord.Fields("USDBankCode").Value)
        strRMBBankName = G_objService.SB_MyTrim(objRecord.Fields("RMBBankName").Value)
        strRMBBankCode = G_objService.SB_MyTrim(objRecord.Fields("RMBBankCode").Value)
        strSubtractName = G_objService.SB_MyTrim(objRecord.Fields("SubtractName").Value)
        lFreeStockDays = G_objService.SB_MyVal(objRecord.Fields("FreeStockDays").Value)
        strFinCode = G_objService.SB_MyTrim(objRecord.Fields("FinCode").Value)
        lObjTypeIdx = G_objService.SB_MyVal(objRecord.Fields("ObjTypeIdx").Value)
        cDebitCount = G_objService.SB_MyVal(objRecord.Fields("DebitCount").Value)
        cDebitMin = G_objService.SB_MyVal(objRecord.Fields("DebitMin").Value)
        cDebitFreeze = G_objService.SB_MyVal(objRecord.Fields("DebitFreeze").Value)
        cDebitPayTotal = G_objService.SB_MyVal(objRecord.Fields("DebitPayTotal").Value)
        lClassType = G_objService.SB_MyVal(objRecord.Fields("ClassType").Value)
        strDistributeNo = G_objService.SB_MyTrim(objRecord.Fields("DistributeNo").Value)
        lBLOriCount = G_objService.SB_MyVal(objRecord.Fields("BLOriCount").Value)
        lBLCopyCount = G_objService.SB_MyVal(objRecord.Fields("BLCopyCount").Value)
        lBLIssueType = G_objService.SB_MyVal(objRecord.Fields("BLIssueType").Value)
        lAccPayType = G_objService.SB_MyVal(objRecord.Fields("AccPayType").Value)
        lGiftType = G_objService.SB_MyVal(objRecord.Fields("GiftType").Value)
        lPayObjType = G_objService.SB_MyVal(objRecord.Fields("PayObjType").Value)
        lOutPutType = G_objService.SB_MyVal(objRecord.Fields("OutPutType").Value)
        lAccPayMonType = G_objService.SB_MyVal(objRecord.Fields("AccPayMonType").Value)
        lAccCutDay = G_objService.SB_MyVal(objRecord.Fields("AccCutDay").Value)
        lAccPayDay = G_objService.SB_MyVal(objRecord.Fields("AccPayDay").Value)
        strFeeSeperate = G_objService.SB_MyTrim(objRecord.Fields("FeeSeperate").Value)
        lNPNetType = G_objService.SB_MyVal(objRecord.Fields("NPNetType").Value)
        lNPOwnType = G_objService.SB_MyVal(objRecord.Fields("NPOwnType").Value)
        cSalesRate = G_objService.SB_MyVal(objRecord.Fields("SalesRate").Value)
        strSales1No = G_objService.SB_MyTrim(objRecord.Fields("Sales1No").Value)
        cSales1Rate = G_objService.SB_MyVal(objRecord.Fields("Sales1Rate").Value)
        strSales2No = G_objService.SB_MyTrim(objRecord.Fields("Sales2No").Value)
        cSales2Rate = G_objService.SB_MyVal(objRecord.Fields("Sales2Rate").Value)
        strContractCode = G_objService.SB_MyTrim(objRecord.Fields("ContractCode").Value)
        ' ContractDate is one of five date columns read with DB_MyDate. GetUpdateSQL writes the
        ' same five back with Format, except that it takes MTLastDate from the service clock.
        dtContractDate = G_objService.DB_MyDate(objRecord.Fields("ContractDate").Value)
        strInvoHead = G_objService.SB_MyTrim(objRecord.Fields("InvoHead").Value)
        strLicenseCode = G_objService.SB_MyTrim(objRecord.Fields("LicenseCode").Value)
        strOrgCode = G_objService.SB_MyTrim(objRecord.Fields("OrgCode").Value)
        strCheckCode = G_objService.SB_MyTrim(objRecord.Fields("CheckCode").Value)
        lHXIssueType = G_objService.SB_MyVal(objRecord.Fields("HXIssueType").Value)
        strWebSite = G_objService.SB_MyTrim(objRecord.Fields("WebSite").Value)
        strCompanyNote = G_objService.SB_MyTrim(objRecord.Fields("CompanyNote").Value)
        strMTMKPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MTMKPersonNo").Value)
        dtMTMKDate = G_objService.DB_MyDate(objRecord.Fields("MTMKDate").Value)
        strMTLastPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MTLastPersonNo").Value)
        dtMTLastDate = G_objService.DB_MyDate(objRecord.Fields("MTLastDate").Value)
        strSectionNo = G_objService.SB_MyTrim(objRecord.Fields("SectionNo").Value)
        dtMakingDate = G_objService.DB_MyDate(objRecord.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRecord.Fields("MakingPersonNo").Value)
        dtContractBeginDate = G_objService.DB_MyDate(objRecord.Fields("ContractBeginDate").Value)
        lVATNote = G_objService.SB_MyVal(objRecord.Fields("VATNote").Value)
        strWMSInFeeGrpNo = G_objService.SB_MyTrim(objRecord.Fields("WMSInFeeGrpNo").Value)
        strWMSOutFeeGrpNo = G_objService.SB_MyTrim(objRecord.Fields("WMSOutFeeGrpNo").Value)
        strWMSStkFeeGrpNo = G_objService.SB_MyTrim(objRecord.Fields("WMSStkFeeGrpNo").Value)
        lOWNerType = G_objService.SB_MyVal(objRecord.Fields("OWNerType").Value)
        lObjInnerType = G_objService.SB_MyVal(objRecord.Fields("ObjInnerType").Value)
        lInvoType = G_objService.SB_MyVal(objRecord.Fields("InvoType").Value)
        lTaxRateType = G_objService.SB_MyVal(objRecord.Fields("TaxRateType").Value)
        strObjProvinceNo = G_objService.SB_MyTrim(objRecord.Fields("ObjProvinceNo").Value)
        strObjAreaNo = G_objService.SB_MyTrim(objRecord.Fields("ObjAreaNo").Value)
        cIncomeLevel = G_objService.SB_MyVal(objRecord.Fields("IncomeLevel").Value)
        lMTAppType = G_objService.SB_MyVal(objRecord.Fields("MTAppType").Value)
        strDefLocationNo = G_objService.SB_MyTrim(objRecord.Fields("DefLocationNo").Value)
        strProfitCenterNo = G_objService.SB_MyTrim(objRecord.Fields("ProfitCenterNo").Value)
        strAffiliatedNo = G_objService.SB_MyTrim(objRecord.Fields("AffiliatedNo").Value)
        lObjPort = G_objService.SB_MyVal(objRecord.Fields("ObjPort").Value)
        strCustomsTen = G_objService.SB_MyTrim(objRecord.Fields("CustomsTen").Value)
        strQuarantineTen = G_objService.SB_MyTrim(objRecord.Fields("QuarantineTen").Value)
        strSocialCredit = G_objService.SB_MyTrim(objRecord.Fields("SocialCredit").Value)
        strManualNo = G_objService.SB_MyTrim(objRecord.Fields("ManualNo").Value)
        strTradeNations = G_objService.SB_MyTrim(objRecord.Fields("TradeNations").Value)
        strAEOCode = G_objService.SB_MyTrim(objRecord.Fields("AEOCode").Value)
        lWHType = G_objService.SB_MyVal(objRecord.Fields("WHType").Value)
        lInvoicelimit = G_objService.SB_MyVal(objRecord.Fields("Invoicelimit").Value)
        lMonitorType = G_objService.SB_MyVal(objRecord.Fields("MonitorType").Value)
        ' Fields are assigned directly and bypass the setters, so the status is untouched here and
        ' LoadFromDB sets it afterwards.
        objRecord.Close()
        Exit Function

' Fields copied before the error stay in place here. LoadFromDB's L1 clears them, because this
' returns False.
L0:
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadDataFromDB = False
        If Not objRecord Is Nothing Then
            ' State is a bit mask, so the open flag is tested with And rather than with equality.
            If (objRecord.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                objRecord.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds the UPDATE for the row matched by strObjectNo and sets every column except ObjectNo
    ''' from the fields. Strings pass through SB_FormatSQLString inside single quotes, numbers are
    ''' appended bare with &amp;, and dates are quoted in Format's year-month-day, 24-hour form.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        '根据当前对象的状态，得到更新SQL
        Dim strReturn As String

        strReturn = "Update MTObject Set "
        ' RemberCode is upper-cased on the way out, the same as in GetInsertSQL, so the stored
        ' value is always upper case.
        strReturn = strReturn + "RemberCode='" + G_objService.SB_FormatSQLString(UCase(strRemberCode)) + "',"
        strReturn = strReturn + "ObjectNameC='" + G_objService.SB_FormatSQLString(strObjectNameC) + "',"
        strReturn = strReturn + "ObjectNameE='" + G_objService.SB_FormatSQLString(strObjectNameE) + "',"
        ' Example: with lValidFlag = 1 this appends ValidFlag=1, with no quotes around the number.
        strReturn = strReturn + "ValidFlag=" & lValidFlag & ","
        strReturn = strReturn + "DeleteFlag=" & lDeleteFlag & ","
        strReturn = strReturn + "ObjectType=" & lObjectType & ","
        strReturn = strReturn + "SalesNo='" + G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strReturn = strReturn + "AgentNo='" + G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strReturn = strReturn + "Address='" + G_objService.SB_FormatSQLString(strAddress) + "',"
        strReturn = strReturn + "ZipCode='" + G_objService.SB_FormatSQLString(strZipCode) + "',"
        strReturn = strReturn + "LinkMan1='" + G_objService.SB_FormatSQLString(strLinkMan1) + "',"
        strReturn = strReturn + "Fax1='" + G_objService.SB_FormatSQLString(strFax1) + "',"
        strReturn = strReturn + "Tel1='" + G_objService.SB_FormatSQLString(strTel1) + "',"
        strReturn = strReturn + "EMail1='" + G_objService.SB_FormatSQLString(strEMail1) + "',"
        strReturn = strReturn + "LinkMan2='" + G_objService.SB_FormatSQLString(strLinkMan2) + "',"
        strReturn = strReturn + "Fax2='" + G_objService.SB_FormatSQLString(strFax2) + "',"
        strReturn = strReturn + "Tel2='" + G_objService.SB_FormatSQLString(strTel2) + "',"
        strReturn = strReturn + "EMail2='" + G_objService.SB_FormatSQLString(strEMail2) + "',"
        strReturn = strReturn + "LinkMan3='" + G_objService.SB_FormatSQLString(strLinkMan3) + "',"
        strReturn = strReturn + "Fax3='" + G_objService.SB_FormatSQLString(strFax3) + "',"
        strReturn = strReturn + "Tel3='" + G_objService.SB_FormatSQLString(strTel3) + "',"
        strReturn = strReturn + "EMail3='" + G_objService.SB_FormatSQLString(strEMail3) + "',"
        strReturn = strReturn + "CustomCode='" + G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strReturn = strReturn + "City='" + G_objService.SB_FormatSQLString(strCity) & "',"
        strReturn = strReturn + "CoutryNo='" + G_objService.SB_FormatSQLString(strCoutryNo) & "',"
        strReturn = strReturn + "TaxCode='" + G_objService.SB_FormatSQLString(strTaxCode) + "',"
        strReturn = strReturn + "ObjectNote='" + G_objService.SB_FormatSQLString(strObjectNote) + "',"
        strReturn = strReturn + "DepartmentNo='" + G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strReturn = strReturn + "StandarCode='" + G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strReturn = strReturn + "ClassNo='" + G_objService.SB_FormatSQLString(strClassNo) & "',"
        strReturn = strReturn + "SubLevel=" & lSubLevel & ","
        strReturn = strReturn + "FatherNo='" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        strReturn = strReturn + "USDBankName='" + G_objService.SB_FormatSQLString(strUSDBankName) + "',"
        strReturn = strReturn + "USDBankCode='" + G_objService.SB_FormatSQLString(strUSDBankCode) + "',"
        strReturn = strReturn + "RMBBankName='" + G_objService.SB_FormatSQLString(strRMBBankName) + "',"
        strReturn = strReturn + "RMBBankCode='" + G_objService.SB_FormatSQLString(strRMBBankCode) + "',"
        strReturn = strReturn + "SubtractName='" + G_objService.SB_FormatSQLString(strSubtractName) + "',"
        strReturn = strReturn + "FreeStockDays=" & lFreeStockDays & ","
        strReturn = strReturn + "FinCode='" + G_objService.SB_FormatSQLString(strFinCode) + "',"
        strReturn = strReturn + "ObjTypeIdx=" & lObjTypeIdx & ","
        ' The debit amounts and the rates below are appended without quotes through &, the same
        ' way as the integer columns.
        strReturn = strReturn + "DebitCount=" & cDebitCount & ","
        strReturn = strReturn + "DebitMin=" & cDebitMin & ","
        strReturn = strReturn + "DebitFreeze=" & cDebitFreeze & ","
        strReturn = strReturn + "DebitPayTotal=" & cDebitPayTotal & ","
        strReturn = strReturn + "ClassType=" & lClassType & ","
        strReturn = strReturn + "DistributeNo='" + G_objService.SB_FormatSQLString(strDistributeNo) + "',"
        strReturn = strReturn + "BLOriCount=" & lBLOriCount & ","
        strReturn = strReturn + "BLCopyCount=" & lBLCopyCount & ","
        strReturn = strReturn + "BLIssueType=" & lBLIssueType & ","
        strReturn = strReturn + "AccPayType=" & lAccPayType & ","
        strReturn = strReturn + "GiftType=" & lGiftType & ","
        strReturn = strReturn + "PayObjType=" & lPayObjType & ","
        strReturn = strReturn + "OutPutType=" & lOutPutType & ","
        strReturn = strReturn + "AccPayMonType=" & lAccPayMonType & ","
        strReturn = strReturn + "AccCutDay=" & lAccCutDay & ","
        strReturn = strReturn + "AccPayDay=" & lAccPayDay & ","
        strReturn = strReturn + "FeeSeperate='" + G_objService.SB_FormatSQLString(strFeeSeperate) + "',"
        strReturn = strReturn + "NPNetType=" & lNPNetType & ","
        strReturn = strReturn + "NPOwnType=" & lNPOwnType & ","
        strReturn = strReturn + "SalesRate=" & cSalesRate & ","
        strReturn = strReturn + "Sales1No='" + G_objService.SB_FormatSQLString(strSales1No) + "',"
        strReturn = strReturn + "Sales1Rate=" & cSales1Rate & ","
        strReturn = strReturn + "Sales2No='" + G_objService.SB_FormatSQLString(strSales2No) + "',"
        strReturn = strReturn + "Sales2Rate=" & cSales2Rate & ","
        strReturn = strReturn + "ContractCode='" + G_objService.SB_FormatSQLString(strContractCode) + "',"
        strReturn = strReturn + "ContractDate='" + Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn + "InvoHead='" + G_objService.SB_FormatSQLString(strInvoHead) + "',"
        strReturn = strReturn + "LicenseCode='" + G_objService.SB_FormatSQLString(strLicenseCode) + "',"
        strReturn = strReturn + "OrgCode='" + G_objService.SB_FormatSQLString(strOrgCode) + "',"
        strReturn = strReturn + "CheckCode='" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        strReturn = strReturn + "HXIssueType=" & lHXIssueType & ","
        strReturn = strReturn + "WebSite='" + G_objService.SB_FormatSQLString(strWebSite) + "',"
        ' The creator fields are written back from the object, so they keep their loaded values
        ' unless a caller changes them.
        strReturn = strReturn + "MTMKPersonNo='" + G_objService.SB_FormatSQLString(strMTMKPersonNo) + "',"
        strReturn = strReturn + "MTMKDate='" + Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' The last-change person and time come from the service when the SQL is built, not from
        ' strMTLastPersonNo or dtMTLastDate.
        strReturn = strReturn + "MTLastPersonNo='" + G_objService.LG_GetParaStr(101) & "',"
        strReturn = strReturn + "MTLastDate='" + G_objService.SB_GetTimeNow & "',"
        strReturn = strReturn + "CompanyNote='" + G_objService.SB_FormatSQLString(strCompanyNote) + "',"
        strReturn = strReturn + "SectionNo='" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        strReturn = strReturn + "MakingDate='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn + "MakingPersonNo='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strReturn = strReturn + "ContractBeginDate='" + Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn + "VATNote=" & lVATNote & ","
        strReturn = strReturn + "WMSInFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) + "',"
        strReturn = strReturn + "WMSOutFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) + "',"
        strReturn = strReturn + "WMSStkFeeGrpNo='" + G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) + "',"
        strReturn = strReturn + "OWNerType=" & lOWNerType & ","
        strReturn = strReturn + "ObjInnerType=" & lObjInnerType & ","
        strReturn = strReturn + "InvoType=" & lInvoType & ","
        strReturn = strReturn + "TaxRateType=" & lTaxRateType & ","
        strReturn = strReturn + "ObjProvinceNo='" + G_objService.SB_FormatSQLString(strObjProvinceNo) + "',"
        strReturn = strReturn + "ObjAreaNo='" + G_objService.SB_FormatSQLString(strObjAreaNo) + "',"
        strReturn = strReturn + "IncomeLevel=" & cIncomeLevel & ","
        strReturn = strReturn + "MTAppType=" & lMTAppType & ","
        strReturn = strReturn + "DefLocationNo='" + G_objService.SB_FormatSQLString(strDefLocationNo) + "',"
        strReturn = strReturn + "ProfitCenterNo='" + G_objService.SB_FormatSQLString(strProfitCenterNo) + "',"
        strReturn = strReturn + "AffiliatedNo='" + G_objService.SB_FormatSQLString(strAffiliatedNo) + "',"
        strReturn = strReturn + "ObjPort=" & lObjPort & ","
        strReturn = strReturn + "CustomsTen='" + G_objService.SB_FormatSQLString(strCustomsTen) + "',"
        strReturn = strReturn + "QuarantineTen='" + G_objService.SB_FormatSQLString(strQuarantineTen) + "',"
        strReturn = strReturn + "SocialCredit='" + G_objService.SB_FormatSQLString(strSocialCredit) + "',"
        strReturn = strReturn + "ManualNo='" + G_objService.SB_FormatSQLString(strManualNo) + "',"
        strReturn = strReturn + "TradeNations='" + G_objService.SB_FormatSQLString(strTradeNations) + "',"
        strReturn = strReturn + "AEOCode='" + G_objService.SB_FormatSQLString(strAEOCode) + "',"
        strReturn = strReturn + "WHType=" & lWHType & ","
        strReturn = strReturn + "Invoicelimit=" & lInvoicelimit & ","
        ' MonitorType ends the SET list with no trailing comma, so a column appended after it
        ' needs a comma added here before the WHERE clause.
        strReturn = strReturn + "MonitorType=" & lMonitorType & ""

        ' The key comes from strObjectNo, which SaveToDB upper-cases before an INSERT, as the
        ' INSERT stores ObjectNo upper-cased.
        strReturn = strReturn + " Where ObjectNo='" + G_objService.SB_FormatSQLString(strObjectNo) + "'"

        GetUpdateSQL = strReturn
    End Function

    ''' <summary>
    ''' Builds an INSERT that names every column and then lists the values in the same positions.
    ''' The two lists are matched only by order, so a column added to one must be added at the same
    ''' place in the other, as well as in the field list, LoadDataFromDB, GetUpdateSQL and
    ''' ClearData.
    ''' </summary>
    Private Function GetInsertSQL() As String
        '根据当前对象的状态，得到插入记录的SQL

        Dim strReturn As String

        strReturn = "Insert Into MTObject ("
        ' ObjectNo is the key column and comes first in both the column list and the value list.
        strReturn = strReturn & "ObjectNo,"
        strReturn = strReturn & "RemberCode,"
        strReturn = strReturn & "ObjectNameC,"
        strReturn = strReturn & "ObjectNameE,"
        strReturn = strReturn & "ValidFlag,"
        strReturn = strReturn & "DeleteFlag,"
        strReturn = strReturn & "ObjectType,"
        strReturn = strReturn & "SalesNo,"
        strReturn = strReturn & "AgentNo,"
        strReturn = strReturn & "Address,"
        strReturn = strReturn & "ZipCode,"
        strReturn = strReturn & "LinkMan1,"
        strReturn = strReturn & "Fax1,"
        strReturn = strReturn & "Tel1,"
        strReturn = strReturn & "EMail1,"
        strReturn = strReturn & "LinkMan2,"
        strReturn = strReturn & "Fax2,"
        strReturn = strReturn & "Tel2,"
        strReturn = strReturn & "EMail2,"
        strReturn = strReturn & "LinkMan3,"
        strReturn = strReturn & "Fax3,"
        strReturn = strReturn & "Tel3,"
        strReturn = strReturn & "EMail3,"
        strReturn = strReturn & "CustomCode,"
        strReturn = strReturn & "City,"
        strReturn = strReturn & "CoutryNo,"
        strReturn = strReturn & "TaxCode,"
        strReturn = strReturn & "ObjectNote,"
        strReturn = strReturn & "DepartmentNo,"
        strReturn = strReturn & "StandarCode,"
        strReturn = strReturn & "ClassNo,"
        strReturn = strReturn & "SubLevel,"
        strReturn = strReturn & "FatherNo,"
        strReturn = strReturn & "USDBankName,"
        strReturn = strReturn & "USDBankCode,"
        strReturn = strReturn & "RMBBankName,"
        strReturn = strReturn & "RMBBankCode,"
        strReturn = strReturn & "SubtractName,"
        strReturn = strReturn & "FreeStockDays,"
        strReturn = strReturn & "FinCode,"
        strReturn = strReturn & "ObjTypeIdx,"
        strReturn = strReturn & "DebitCount,"
        strReturn = strReturn & "DebitMin,"
        strReturn = strReturn & "DebitFreeze,"
        strReturn = strReturn & "DebitPayTotal,"
        strReturn = strReturn & "ClassType,"
        strReturn = strReturn & "DistributeNo,"
        strReturn = strReturn & "BLOriCount,"
        strReturn = strReturn & "BLCopyCount,"
        strReturn = strReturn & "BLIssueType,"
        strReturn = strReturn & "AccPayType,"
        strReturn = strReturn & "GiftType,"
        strReturn = strReturn & "PayObjType,"
        strReturn = strReturn & "OutPutType,"
        strReturn = strReturn & "AccPayMonType,"
        strReturn = strReturn & "AccCutDay,"
        strReturn = strReturn & "AccPayDay,"
        strReturn = strReturn & "FeeSeperate,"
        strReturn = strReturn & "NPNetType,"
        strReturn = strReturn & "NPOwnType,"
        strReturn = strReturn & "SalesRate,"
        strReturn = strReturn & "Sales1No,"
        strReturn = strReturn & "Sales1Rate,"
        strReturn = strReturn & "Sales2No,"
        strReturn = strReturn & "Sales2Rate,"
        strReturn = strReturn & "ContractCode,"
        strReturn = strReturn & "ContractDate,"
        strReturn = strReturn & "InvoHead,"
        strReturn = strReturn & "LicenseCode,"
        strReturn = strReturn & "OrgCode,"
        strReturn = strReturn & "CheckCode,"
        strReturn = strReturn & "HXIssueType,"
        strReturn = strReturn & "WebSite,"
        strReturn = strReturn & "MTMKPersonNo,"
        strReturn = strReturn & "MTMKDate,"
        strReturn = strReturn & "MTLastPersonNo,"
        strReturn = strReturn & "MTLastDate,"
        strReturn = strReturn & "CompanyNote,"
        strReturn = strReturn & "SectionNo,"
        strReturn = strReturn & "MakingDate,"
        strReturn = strReturn & "MakingPersonNo,"
        strReturn = strReturn & "ContractBeginDate,"
        strReturn = strReturn & "VATNote,"
        strReturn = strReturn & "WMSInFeeGrpNo,"
        strReturn = strReturn & "WMSOutFeeGrpNo,"
        strReturn = strReturn & "WMSStkFeeGrpNo,"
        strReturn = strReturn & "OWNerType,"
        strReturn = strReturn & "ObjInnerType,"
        strReturn = strReturn & "InvoType,"
        strReturn = strReturn & "TaxRateType,"
        strReturn = strReturn & "ObjProvinceNo,"
        strReturn = strReturn & "ObjAreaNo,"
        strReturn = strReturn & "IncomeLevel,"
        strReturn = strReturn & "MTAppType,"
        strReturn = strReturn & "DefLocationNo,"
        strReturn = strReturn & "ProfitCenterNo,"
        strReturn = strReturn & "AffiliatedNo,"
        strReturn = strReturn & "ObjPort,"
        strReturn = strReturn & "CustomsTen,"
        strReturn = strReturn & "QuarantineTen,"
        strReturn = strReturn & "SocialCredit,"
        strReturn = strReturn & "ManualNo,"
        strReturn = strReturn & "TradeNations,"
        strReturn = strReturn & "AEOCode,"
        strReturn = strReturn & "WHType,"
        strReturn = strReturn & "Invoicelimit,"
        strReturn = strReturn & "MonitorType"

        ' The values start here and must follow the column order above one for one.
        strReturn = strReturn & ") Values("

        '字段值
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(UCase(strObjectNo)) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(UCase(strRemberCode)) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strObjectNameC) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strObjectNameE) + "',"
        ' Integer fields are appended bare; a fresh object therefore contributes 1,1, for
        ' ValidFlag and DeleteFlag after the quoted names.
        strReturn = strReturn & lValidFlag & ","
        strReturn = strReturn & lDeleteFlag & ","
        strReturn = strReturn & lObjectType & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strAgentNo) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strAddress) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strZipCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strLinkMan1) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFax1) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strTel1) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strEMail1) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strLinkMan2) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFax2) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strTel2) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strEMail2) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strLinkMan3) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFax3) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strTel3) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strEMail3) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCustomCode) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCity) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCoutryNo) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strTaxCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strObjectNote) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strStandarCode) & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strClassNo) & "',"
        strReturn = strReturn & lSubLevel & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFatherNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strUSDBankName) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strUSDBankCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strRMBBankName) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strRMBBankCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSubtractName) + "',"
        strReturn = strReturn & lFreeStockDays & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFinCode) + "',"
        strReturn = strReturn & lObjTypeIdx & ","
        strReturn = strReturn & cDebitCount & ","
        strReturn = strReturn & cDebitMin & ","
        strReturn = strReturn & cDebitFreeze & ","
        strReturn = strReturn & cDebitPayTotal & ","
        strReturn = strReturn & lClassType & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strDistributeNo) + "',"
        strReturn = strReturn & lBLOriCount & ","
        strReturn = strReturn & lBLCopyCount & ","
        strReturn = strReturn & lBLIssueType & ","
        strReturn = strReturn & lAccPayType & ","
        strReturn = strReturn & lGiftType & ","
        strReturn = strReturn & lPayObjType & ","
        strReturn = strReturn & lOutPutType & ","
        strReturn = strReturn & lAccPayMonType & ","
        strReturn = strReturn & lAccCutDay & ","
        strReturn = strReturn & lAccPayDay & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strFeeSeperate) + "',"
        strReturn = strReturn & lNPNetType & ","
        strReturn = strReturn & lNPOwnType & ","
        strReturn = strReturn & cSalesRate & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSales1No) + "',"
        strReturn = strReturn & cSales1Rate & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSales2No) + "',"
        strReturn = strReturn & cSales2Rate & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strContractCode) + "',"
        ' Date values go in as quoted text. A date left untouched after ClearData inserts the
        ' fixed default date rather than NULL.
        strReturn = strReturn + "'" + Format(dtContractDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strInvoHead) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strLicenseCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strOrgCode) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        strReturn = strReturn & lHXIssueType & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strWebSite) + "',"
        ' MTMKPersonNo and MTMKDate come from the fields, which SaveToDB has filled by now if the
        ' creator was empty.
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strMTMKPersonNo) + "',"
        strReturn = strReturn + "'" + Format(dtMTMKDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' When a row is created, MTLastPersonNo and MTLastDate are set from parameter 101 and
        ' SB_GetTimeNow, the same sources the UPDATE uses.
        strReturn = strReturn + "'" + G_objService.LG_GetParaStr(101) & "',"
        strReturn = strReturn + "'" + G_objService.SB_GetTimeNow & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCompanyNote) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        strReturn = strReturn + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strReturn = strReturn + "'" + Format(dtContractBeginDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strReturn = strReturn & lVATNote & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strWMSInFeeGrpNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strWMSOutFeeGrpNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strWMSStkFeeGrpNo) + "',"
        strReturn = strReturn & lOWNerType & ","
        strReturn = strReturn & lObjInnerType & ","
        strReturn = strReturn & lInvoType & ","
        strReturn = strReturn & lTaxRateType & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strObjProvinceNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strObjAreaNo) + "',"
        strReturn = strReturn & cIncomeLevel & ","
        strReturn = strReturn & lMTAppType & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strDefLocationNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strProfitCenterNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strAffiliatedNo) + "',"
        strReturn = strReturn & lObjPort & ","
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strCustomsTen) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strQuarantineTen) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strSocialCredit) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strManualNo) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strTradeNations) + "',"
        strReturn = strReturn + "'" + G_objService.SB_FormatSQLString(strAEOCode) + "',"
        strReturn = strReturn & lWHType & ","
        strReturn = strReturn & lInvoicelimit & ","
        ' The last value has no comma, so the closing parenthesis below ends the list.
        strReturn = strReturn & lMonitorType & ""

        strReturn = strReturn & ")"

        GetInsertSQL = strReturn
    End Function

    ''' <summary>
    ''' Resets every field to its default and the status to NEW. The constructor, ObjStatus =
    ''' C_OSC_NEW, a failed LoadFromDB and a successful Delete all rely on this reset. strErrorMsg
    ''' is not touched, so an earlier message survives it.
    ''' </summary>
    Public Sub ClearData()
        '清空数据，包括
        '1、对象的值属性
        '2、错误信息
        '3、对象的状态属性
        lObjStatus = SysConst.SysObjStatusConstants.C_OSC_NEW

        ' With the key cleared, the next SaveToDB on this NEW object generates a number unless the
        ' caller sets one first.
        strObjectNo = ""             '客户编号
        strRemberCode = ""           '助记码
        strObjectNameC = ""          '中文名称
        strObjectNameE = ""          '英文名称
        ' The non-zero defaults in this method (ValidFlag and DeleteFlag 1, BLOriCount 3,
        ' BLCopyCount 4, ObjPort -1) are what an untouched new object inserts.
        lValidFlag = 1             '有效标志
        lDeleteFlag = 1            '删除标志
        lObjectType = 0            '客户性质        
        strSalesNo = ""              '销售编号
        strAgentNo = ""              '代理人编号
        strAddress = ""              '地址
        strZipCode = ""              '邮编
        strLinkMan1 = ""             '联系人１
        strFax1 = ""                 '联系人１传真
        strTel1 = ""                 '联系人电话
        strEMail1 = ""               '联系人电子邮件
        strLinkMan2 = ""             '联系人２
        strFax2 = ""                 '联系人2传真
        strTel2 = ""                 '联系人2电话
        strEMail2 = ""               '联系人2电子邮件
        strLinkMan3 = ""             '联系人3
        strFax3 = ""                 '联系人3传真
        strTel3 = ""                 '联系人3电话
        strEMail3 = ""               '联系人3电子邮件
        strCustomCode = ""           '客户海关代码
        strCity = ""                 '所在城市
        strCoutryNo = ""             '所在国家
        strTaxCode = ""              '纳税人识别号
        strObjectNote = ""           '说明
        ' The check is needed because the constructor can run before SetService. Without a
        ' service, the previous department value is kept, and on a new instance that value is
        ' Nothing.
        If Not G_objService Is Nothing Then
            strDepartmentNo = G_objService.LG_GetParaStr(100)         '操作部门
        End If
        strStandarCode = ""          '标准代码
        strClassNo = ""              '所属分类
        lSubLevel = 0              '节点层次
        strFatherNo = ""             '父节点编号
        strUSDBankName = ""          '美元银行名称
        strUSDBankCode = ""          '美元银行账号
        strRMBBankName = ""          '人民币银行名称
        strRMBBankCode = ""          '人民币银行账号
        strSubtractName = ""         '中文银行名称（美元和人民币不同的情况）
        lFreeStockDays = 0         '免租期天数
        strFinCode = ""              '客户资金代码
        lObjTypeIdx = 0            '客户类型分类
        cDebitCount = 0            '总欠款数
        cDebitMin = 0              '最小欠款数，低于此数则不接单
        cDebitFreeze = 0           '欠款冻结线，高于此数则不收支
        cDebitPayTotal = 0         '欠款付接单订金比率
        lClassType = 0             '客户分类
        strDistributeNo = ""         '销售分配表编号
        lBLOriCount = 3            '提单正本数量
        lBLCopyCount = 4           '提单副本数量
        lBLIssueType = 0           '取单正本的方式
        lAccPayType = 0            '费用付款方式
        lGiftType = 0              '旅游券方式
        lPayObjType = 0            '结算方
        lOutPutType = 0            '输出类型
        lAccPayMonType = 0         '帐单月份处理方式
        lAccCutDay = 0             '操作截单天数
        lAccPayDay = 0             '费用客户付款天数
        strFeeSeperate = ""          '费用拆分设置
        lNPNetType = 0             '进口分单类型（净货 1 or  毛货 2 or  自动分仓单分账单 3）
        lNPOwnType = 0             '进口分单所属分仓
        cSalesRate = 0             '卖货提成比例
        strSales1No = ""             '二级销售编号
        cSales1Rate = 0            '二级销售提成比例
        strSales2No = ""             '三级销售编号
        cSales2Rate = 0            '三级销售提成比例
        strContractCode = ""         '合同号
        ' Every date uses the same fixed default rather than Nothing, and saving writes that
        ' default as a literal.
        dtContractDate = CDate("1900-01-01") '合同到期日期
        strInvoHead = ""             '发票抬头
        strLicenseCode = ""          '工商营业执照
        strOrgCode = ""              '组织机构代码
        strCheckCode = ""            '审查项目
        lHXIssueType = 0           '汇讯单历史记录，0=不记录；1打印时记录
        strWebSite = ""              'Webside 网址
        strCompanyNote = ""          '备注
        strMTMKPersonNo = ""         '创建人员
        dtMTMKDate = CDate("1900-01-01")     '创建时间
        strMTLastPersonNo = ""       '最后修改人员
        dtMTLastDate = CDate("1900-01-01")   '最后修改时间
        strSectionNo = ""            '操作部分
        dtMakingDate = CDate("1900-01-01")   '客户资质Making日期
        strMakingPersonNo = ""       '客户资质Making负责人
        dtContractBeginDate = CDate("1900-01-01") '合同开始生效日期
        lVATNote = 0               '打单时是否显示VAT字段
        strWMSInFeeGrpNo = ""        '应用仓储入库费用组编号
        strWMSOutFeeGrpNo = ""       '应用仓储出库费用组编号
        strWMSStkFeeGrpNo = ""       '应用仓储月度费用出库费用组编号
        lOWNerType = 0             '所有者类型:0=自己,1=客户,2=出口业务员
        lObjInnerType = 0          '客户性质(0-未定义,1-客户,2-仓储客户,3-代理,4-航运公司,5-保险,6-卡车公司)        
        lInvoType = 0              '发票类型
        lTaxRateType = 0           '税率字段(0-未定义,1-tel,2-GST,3-VAT)
        strObjProvinceNo = ""        '对象所属省份
        strObjAreaNo = ""            '客户所属区域
        cIncomeLevel = 0           '客户收入级别
        lMTAppType = 0             '客户申请类型(0-标准,1-短跑,2-长跑,3-2个月,4-3个月,5-半年)
        strDefLocationNo = ""        '发票抬头所属机构编号
        strProfitCenterNo = ""       '利润中心编号
        strAffiliatedNo = ""         '从属客户编号
        ' ObjPort is the one integer that defaults to -1 here instead of 0.
        lObjPort = -1      '客户所属仓库
        strCustomsTen = ""           '海关税单号
        strQuarantineTen = ""        '检疫税单号
        strSocialCredit = ""         '社会信用登记号
        strManualNo = ""             '操作手册号
        strTradeNations = ""         '主要交易国别
        strAEOCode = ""              'AEO高级认证企业号
        ' These last three have no comment but follow the same zero default as the other integer
        ' fields.
        lWHType = 0
        lInvoicelimit = 0
        lMonitorType = 0
    End Sub

    ''' <summary>
    ''' The constructor and the ObjStatus setter both call this, so each of them gets the full
    ''' ClearData reset, including the department default from the service.
    ''' </summary>
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Every property setter calls this after a real change. Only UNCHANGE moves, to CHANGE. NEW
    ''' stays NEW, so edits to a new object still INSERT, and CHANGE and DELETE are left as they
    ''' are. Example: LoadFromDB gives UNCHANGE, setting Tel1 to a different number gives CHANGE,
    ''' and SaveToDB runs the UPDATE and sets UNCHANGE again.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '功能：
        '改变对象状态后的一些动作，比如状态的改变
        '返回值：无

        Select Case lObjStatus
            ' An edited new object keeps NEW so that SaveToDB still inserts, fills in defaults and
            ' checks the key.
            Case SysConst.SysObjStatusConstants.C_OSC_NEW
                '新对象
            Case SysConst.SysObjStatusConstants.C_OSC_CHANGE
                '修改后的对象
            Case SysConst.SysObjStatusConstants.C_OSC_UNCHANGE
                '不改变状态
                lObjStatus = SysConst.SysObjStatusConstants.C_OSC_CHANGE
            ' DELETE has no transition here; an object in that status stays there, and SaveToDB
            ' rejects it as a status error.
            Case SysConst.SysObjStatusConstants.C_OSC_DELETE
        End Select
    End Sub

    ''' <summary>
    ''' Returns True when a row has ObjectNo equal to strNo, using the same formatted, quoted match
    ''' as the load and the delete. There is no error handler here, so a query error passes to the
    ''' calling method's handler.
    ''' </summary>
    Private Function CheckKeyExist(ByVal strNo As String) As Boolean
        '功能：检查关键字是否存在，存在返回True，否则返回False
        '输入：关键字
        '输出：是否存在

        Dim objRec As ADODB.Recordset

        '通过查询数据库，确定关键字是否存在
        objRec = G_objService.DB_ExecSelectSQL("Select ObjectNo From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strNo) & "'", False)

        ' Only EOF is tested, so one matching row or several give the same True.
        If objRec.EOF Then
            CheckKeyExist = False
        Else
            CheckKeyExist = True
        End If
        objRec.Close()
    End Function

    ''' <summary>
    ''' Builds the delete log text from the fields as they currently stand, which is why Delete
    ''' calls it after loading the row and before ClearData. Example: ObjectNo A0001, RemberCode AB,
    ''' name X, type 2, both flags 1, sales S1, no agent and department D1 give (Delete Object) --
    ''' ObjNo:A0001,AB,X| Type=2,1,1| No=S1,,D1|.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strTemp As String

        strTemp = "(Delete Object) -- ObjNo:" & strObjectNo & "," & strRemberCode & "," & strObjectNameC & "|"
        ' Trim turns the integers into text here; with Option Strict Off the conversion happens
        ' implicitly.
        strTemp = strTemp & " Type=" & Trim(lObjectType) & "," & Trim(lValidFlag) & "," & Trim(lDeleteFlag) & "|"
        ' No= is joined with +, which concatenates two strings the same way as &; only the agent
        ' number is trimmed in this part.
        strTemp = strTemp & " No=" + strSalesNo & "," & Trim(strAgentNo) & "," & strDepartmentNo & "|"

        GetLogString = strTemp
    End Function
End Class
