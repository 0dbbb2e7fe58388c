Imports Fennoza.CalvoBex.SysConst
Imports Fennoza.CalvoBex.DBProcedure

Imports Fennoza.AWSysPrevlige

Imports System.Math
Imports ADODB

''' <summary>
''' 仓库入库管理
''' </summary>
''' <remarks></remarks>
Partial Public Class WMSInMain
    Inherits CalvoBex.SysBaseCargo

    '-------------------------------------------
    ' 系统公用
    '-------------------------------------------
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.SysObjStatus_New
    Private strErrorMsg As String = ""

    '-------------------------------------------
    ' 私有变量定义
    '-------------------------------------------
    Private lInMainID As Integer
    Private lInMainType As Integer
    Private strInMainCode As String
    Private dtInMainDate As DateTime
    Private strInMainTime As String
    Private cInMainQty As Decimal
    Private lInMainStatus As Integer
    Private strInMainNote As String
    Private dtMakingDate As DateTime
    Private strMakingPersonNo As String
    Private strInPersonNo As String
    Private strDepartmentNo As String
    Private lCommitFlag As Integer
    Private dtCommitDate As DateTime
    Private strCommitPersonNo As String
    Private lConfirmFlag As Integer
    Private dtConfirmDate As DateTime
    Private strConfirmPersonNo As String
    Private lHBillID As Integer
    Private lOrderBillID As Integer
    Private cInMainWT As Decimal
    Private cInMainVol As Decimal
    Private strInMainFlowNo As String
    Private strWareHouseNo As String
    Private strOBLCode As String
    Private strVenderNo As String
    Private strInCustomerNo As String
    Private strFeeObjectNo As String
    Private cInMainPkgQty As Decimal
    Private strInContractCode As String
    Private strVenderContactor As String
    Private strVenderTel As String
    Private strVenderFax As String
    Private strVenderEmail As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private lInMainCarType As Integer
    Private strInMainCarNum As String
    Private cInMainOutQty As Decimal
    Private strInMainDriverName As String
    Private strInMainDriverTel As String
    Private strInMainOrder As String
    Private strInMainPOCode As String
    Private lInMainPalletCount As Integer
    Private strBuyAgentNo As String
    Private strBuyAgentContactor As String
    Private strBuyAgentTel As String
    Private strBuyAgentFax As String
    Private strBuyAgentEmail As String
    Private strVenderName As String
    Private strVenderContactorName As String
    Private strBuyAgentName As String
    Private strBuyAgentContactorName As String
    Private strTruckCompanyName As String
    Private strCustomerCode As String
    Private strTransportCode As String
    Private strInBarCode As String
    Private strInvoiceCode As String
    Private dtStatusDate As DateTime '状态变迁值
    Private strStatusPersonNo As String '状态变迁操作者
    Private lWMSInnerType As Integer
    Private cInMainFeeWT As Decimal
    Private dtFeeStartDate As DateTime
    Private strInFeeGrpNo As String
    Private lInFeePayType As Integer
    Private lImExType As Integer '内外贸标志
    Private strInCostGrpNo As String '成本费用组
    Private dtOrderInDate As DateTime
    Private lInMainPrtFlag As Integer '打印标识
    Private dtInMainPrtDate As DateTime '打印时间
    Private strInMainPrtPerson As String '打印确认人
    Private strPledgeeObjectNo As String

    ''' <summary>
    ''' Set only by the setters whose fields SubMakeLogUpdate compares; the other setters change
    ''' only the status.
    ''' </summary>
    Private bContentChange As Boolean = False

    Public Sub New()
        SetDefaultNew()
    End Sub


    ''' <summary>
    ''' When the new service is not connected, the previous service is kept and False is returned.
    ''' </summary>
    Public Function SetService(ByVal objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
        Else
            SetService = False
        End If
    End Function

    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal lValue As SysObjStatusConstants)
            If lObjStatus <> lValue Then
                lObjStatus = lValue
            End If
        End Set
    End Property

    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property

    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal lValue As Integer)
            lInMainID = lValue
        End Set
    End Property

    Public Property InMainType() As Integer
        Get
            InMainType = lInMainType
        End Get
        Set(ByVal lValue As Integer)
            If lInMainType <> lValue Then
                lInMainType = lValue

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainCode() As String
        Get
            InMainCode = strInMainCode
        End Get
        Set(ByVal strValue As String)
            If strInMainCode <> strValue Then
                strInMainCode = strValue

                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InMainDate() As DateTime
        Get
            InMainDate = dtInMainDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtInMainDate <> dtValue Then
                dtInMainDate = dtValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InMainTime() As String
        Get
            InMainTime = strInMainTime
        End Get
        Set(ByVal strValue As String)
            If strInMainTime <> strValue Then
                strInMainTime = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainQty() As Decimal
        Get
            InMainQty = cInMainQty
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainQty <> cValue Then
                cInMainQty = cValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InMainStatus() As Integer
        Get
            InMainStatus = lInMainStatus
        End Get
        Set(ByVal lValue As Integer)
            If lInMainStatus <> lValue Then
                lInMainStatus = lValue

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainNote() As String
        Get
            InMainNote = strInMainNote
        End Get
        Set(ByVal strValue As String)
            If strInMainNote <> strValue Then
                strInMainNote = strValue

                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingDate() As DateTime
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtMakingDate <> dtValue Then
                dtMakingDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal strValue As String)
            If strMakingPersonNo <> strValue Then
                strMakingPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InPersonNo() As String
        Get
            InPersonNo = strInPersonNo
        End Get
        Set(ByVal strValue As String)
            If strInPersonNo <> strValue Then
                strInPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal strValue As String)
            If strDepartmentNo <> strValue Then
                strDepartmentNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitFlag() As Integer
        Get
            CommitFlag = lCommitFlag
        End Get
        Set(ByVal lValue As Integer)
            If lCommitFlag <> lValue Then
                lCommitFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitDate() As DateTime
        Get
            CommitDate = dtCommitDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtCommitDate <> dtValue Then
                dtCommitDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CommitPersonNo() As String
        Get
            CommitPersonNo = strCommitPersonNo
        End Get
        Set(ByVal strValue As String)
            If strCommitPersonNo <> strValue Then
                strCommitPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmFlag() As Integer
        Get
            ConfirmFlag = lConfirmFlag
        End Get
        Set(ByVal lValue As Integer)
            If lConfirmFlag <> lValue Then
                lConfirmFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmDate() As DateTime
        Get
            ConfirmDate = dtConfirmDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtConfirmDate <> dtValue Then
                dtConfirmDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ConfirmPersonNo() As String
        Get
            ConfirmPersonNo = strConfirmPersonNo
        End Get
        Set(ByVal strValue As String)
            If strConfirmPersonNo <> strValue Then
                strConfirmPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal lValue As Integer)
            ' A value of 0 is ignored, so this ID cannot be set to 0 through the property;
            ' ClearData uses -1 instead.
            If lHBillID <> lValue And lValue <> 0 Then
                lHBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal lValue As Integer)
            ' A value of 0 is ignored here too; ClearData uses -1.
            If lOrderBillID <> lValue And lValue <> 0 Then
                lOrderBillID = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainWT() As Decimal
        Get
            InMainWT = cInMainWT
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainWT <> cValue Then
                cInMainWT = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainVol() As Decimal
        Get
            InMainVol = cInMainVol
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainVol <> cValue Then
                cInMainVol = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainFeeWT() As Decimal
        Get
            InMainFeeWT = cInMainFeeWT
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainFeeWT <> cValue Then
                cInMainFeeWT = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property


    Public Property InFeeGrpNo() As String
        Get
            InFeeGrpNo = strInFeeGrpNo
        End Get
        Set(ByVal strValue As String)
            If strInFeeGrpNo <> strValue Then
                strInFeeGrpNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InMainFlowNo() As String
        Get
            InMainFlowNo = strInMainFlowNo
        End Get
        Set(ByVal strValue As String)
            If strInMainFlowNo <> strValue Then
                strInMainFlowNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal strValue As String)
            If strWareHouseNo <> strValue Then
                strWareHouseNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property OBLCode() As String
        Get
            OBLCode = strOBLCode
        End Get
        Set(ByVal strValue As String)
            If strOBLCode <> strValue Then
                strOBLCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderNo() As String
        Get
            VenderNo = strVenderNo
        End Get
        Set(ByVal strValue As String)
            If strVenderNo <> strValue Then
                strVenderNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InCustomerNo() As String
        Get
            InCustomerNo = strInCustomerNo
        End Get
        Set(ByVal strValue As String)
            If strInCustomerNo <> strValue Then
                strInCustomerNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal strValue As String)
            If strFeeObjectNo <> strValue Then
                strFeeObjectNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InMainPkgQty() As Decimal
        Get
            InMainPkgQty = cInMainPkgQty
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainPkgQty <> cValue Then
                cInMainPkgQty = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InContractCode() As String
        Get
            InContractCode = strInContractCode
        End Get
        Set(ByVal strValue As String)
            If strInContractCode <> strValue Then
                strInContractCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderContactor() As String
        Get
            VenderContactor = strVenderContactor
        End Get
        Set(ByVal strValue As String)
            If strVenderContactor <> strValue Then
                strVenderContactor = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderTel() As String
        Get
            VenderTel = strVenderTel
        End Get
        Set(ByVal strValue As String)
            If strVenderTel <> strValue Then
                strVenderTel = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderFax() As String
        Get
            VenderFax = strVenderFax
        End Get
        Set(ByVal strValue As String)
            If strVenderFax <> strValue Then
                strVenderFax = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderEmail() As String
        Get
            VenderEmail = strVenderEmail
        End Get
        Set(ByVal strValue As String)
            If strVenderEmail <> strValue Then
                strVenderEmail = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerContactor() As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal strValue As String)
            If strCustomerContactor <> strValue Then
                strCustomerContactor = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerTel() As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal strValue As String)
            If strCustomerTel <> strValue Then
                strCustomerTel = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerFax() As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal strValue As String)
            If strCustomerFax <> strValue Then
                strCustomerFax = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CustomerEmail() As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal strValue As String)
            If strCustomerEmail <> strValue Then
                strCustomerEmail = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainCarType() As Integer
        Get
            InMainCarType = lInMainCarType
        End Get
        Set(ByVal lValue As Integer)
            If lInMainCarType <> lValue Then
                lInMainCarType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainCarNum() As String
        Get
            InMainCarNum = strInMainCarNum
        End Get
        Set(ByVal strValue As String)
            If strInMainCarNum <> strValue Then
                strInMainCarNum = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainOutQty() As Decimal
        Get
            InMainOutQty = cInMainOutQty
        End Get
        Set(ByVal cValue As Decimal)
            If cInMainOutQty <> cValue Then
                cInMainOutQty = cValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainDriverName() As String
        Get
            InMainDriverName = strInMainDriverName
        End Get
        Set(ByVal strValue As String)
            If strInMainDriverName <> strValue Then
                strInMainDriverName = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainDriverTel() As String
        Get
            InMainDriverTel = strInMainDriverTel
        End Get
        Set(ByVal strValue As String)
            If strInMainDriverTel <> strValue Then
                strInMainDriverTel = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainOrder() As String
        Get
            InMainOrder = strInMainOrder
        End Get
        Set(ByVal strValue As String)
            If strInMainOrder <> strValue Then
                strInMainOrder = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPOCode() As String
        Get
            InMainPOCode = strInMainPOCode
        End Get
        Set(ByVal strValue As String)
            If strInMainPOCode <> strValue Then
                strInMainPOCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPalletCount() As Integer
        Get
            InMainPalletCount = lInMainPalletCount
        End Get
        Set(ByVal lValue As Integer)
            If lInMainPalletCount <> lValue Then
                lInMainPalletCount = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentNo() As String
        Get
            BuyAgentNo = strBuyAgentNo
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentNo <> strValue Then
                strBuyAgentNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property BuyAgentContactor() As String
        Get
            BuyAgentContactor = strBuyAgentContactor
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentContactor <> strValue Then
                strBuyAgentContactor = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentTel() As String
        Get
            BuyAgentTel = strBuyAgentTel
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentTel <> strValue Then
                strBuyAgentTel = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentFax() As String
        Get
            BuyAgentFax = strBuyAgentFax
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentFax <> strValue Then
                strBuyAgentFax = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentEmail() As String
        Get
            BuyAgentEmail = strBuyAgentEmail
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentEmail <> strValue Then
                strBuyAgentEmail = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderName() As String
        Get
            VenderName = strVenderName
        End Get
        Set(ByVal strValue As String)
            If strVenderName <> strValue Then
                strVenderName = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VenderContactorName() As String
        Get
            VenderContactorName = strVenderContactorName
        End Get
        Set(ByVal strValue As String)
            If strVenderContactorName <> strValue Then
                strVenderContactorName = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property BuyAgentName() As String
        Get
            BuyAgentName = strBuyAgentName
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentName <> strValue Then
                strBuyAgentName = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property BuyAgentContactorName() As String
        Get
            BuyAgentContactorName = strBuyAgentContactorName
        End Get
        Set(ByVal strValue As String)
            If strBuyAgentContactorName <> strValue Then
                strBuyAgentContactorName = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TruckCompanyName() As String
        Get
            TruckCompanyName = strTruckCompanyName
        End Get
        Set(ByVal strValue As String)
            If strTruckCompanyName <> strValue Then
                strTruckCompanyName = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal strValue As String)
            If strCustomerCode <> strValue Then
                strCustomerCode = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property TransportCode() As String
        Get
            TransportCode = strTransportCode
        End Get
        Set(ByVal strValue As String)
            If strTransportCode <> strValue Then
                strTransportCode = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property

    Public Property InBarCode() As String
        Get
            InBarCode = strInBarCode
        End Get
        Set(ByVal strValue As String)
            If strInBarCode <> strValue Then
                strInBarCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal strValue As String)
            If strInvoiceCode <> strValue Then
                strInvoiceCode = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusDate() As DateTime
        Get
            StatusDate = dtStatusDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtStatusDate <> dtValue Then
                dtStatusDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusPersonNo() As String
        Get
            StatusPersonNo = strStatusPersonNo
        End Get
        Set(ByVal strValue As String)
            If strStatusPersonNo <> strValue Then
                strStatusPersonNo = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property WMSInnerType() As Integer
        Get
            WMSInnerType = lWMSInnerType
        End Get
        Set(ByVal lValue As Integer)
            If lWMSInnerType <> lValue Then
                lWMSInnerType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FeeStartDate() As DateTime
        Get
            FeeStartDate = dtFeeStartDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtFeeStartDate <> dtValue Then
                dtFeeStartDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InFeePayType() As Integer
        Get
            InFeePayType = lInFeePayType
        End Get
        Set(ByVal lValue As Integer)
            If lInFeePayType <> lValue Then
                lInFeePayType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ImExType() As Integer
        Get
            ImExType = lImExType
        End Get
        Set(ByVal lValue As Integer)
            If lImExType <> lValue Then
                lImExType = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InCostGrpNo() As String
        Get
            InCostGrpNo = strInCostGrpNo
        End Get
        Set(ByVal strValue As String)
            If strInCostGrpNo <> strValue Then
                strInCostGrpNo = strValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OrderInDate() As DateTime
        Get
            OrderInDate = dtOrderInDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtOrderInDate <> dtValue Then
                dtOrderInDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPrtFlag() As Integer
        Get
            InMainPrtFlag = lInMainPrtFlag
        End Get
        Set(ByVal lValue As Integer)
            If lInMainPrtFlag <> lValue Then
                lInMainPrtFlag = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPrtDate() As DateTime
        Get
            InMainPrtDate = dtInMainPrtDate
        End Get
        Set(ByVal dtValue As DateTime)
            If dtInMainPrtDate <> dtValue Then
                dtInMainPrtDate = dtValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InMainPrtPerson() As String
        Get
            InMainPrtPerson = strInMainPrtPerson
        End Get
        Set(ByVal strValue As String)
            If strInMainPrtPerson <> strValue Then
                strInMainPrtPerson = strValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PledgeeObjectNo() As String
        Get
            PledgeeObjectNo = strPledgeeObjectNo
        End Get
        Set(ByVal lValue As String)
            If strPledgeeObjectNo <> lValue Then
                strPledgeeObjectNo = lValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads a record into this object. A negative key falls back to the current InMainID, and a
    ''' key that is still negative returns False without touching the fields. On failure the fields
    ''' are cleared and the error text is appended to ErrorMessage.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        '-------------------------------------------------------------------
        ' 从数据库中读出所需数据
        '   lKey  :  键值
        '-------------------------------------------------------------------

        On Error GoTo ProcError

        ' An omitted key arrives as -1 and is replaced by the current ID; 0 is passed on to the
        ' query.
        If lKey < 0 Then
            lKey = lInMainID
        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If
        LoadFromDB = False
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                lInMainID = lKey
                LoadFromDB = True
            Else
                GoTo ProcError
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ProcError
        End If
        ' Status becomes Exist only after a successful load; ChangeObjStatus depends on this to
        ' mark later edits.
        lObjStatus = SysObjStatusConstants.SysObjStatus_Exist

        Exit Function

ProcError:
        ClearData(False)
        strErrorMsg = strErrorMsg + ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Turns a stored receipt into a new, unsaved one. When that key is already loaded, InMainID is
    ''' set to -1 and the status changes, and nothing is reloaded. Otherwise the record is loaded
    ''' and InMainID is set to -1.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then
            lKey = lInMainID
        End If

        If lKey < 0 Then
            CopyFromDB = False
        Else
            If lKey = lInMainID And lObjStatus = SysObjStatusConstants.SysObjStatus_Exist Then
                lInMainID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatus_New

                CopyFromDB = True
            Else
                If LoadFromDB(lKey) Then
                    lInMainID = -1
                    lObjStatus = SysObjStatusConstants.SysObjStatus_New

                    CopyFromDB = True
                Else
                    CopyFromDB = False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Deletes a receipt, but only after SubCheckDelete allows it. Pallets and items go first, then
    ''' procedure 200, then the pre-receipt link, the header and the remaining links. On success the
    ''' object is cleared.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        '------------------------------------------------------------------------
        ' 从数据库中删除所需数据（调用存储过程）
        '   lKey  :  键值
        '   返回   TRUE  成功
        '         FALSE 失败
        '-----------------------------------------------------------------------

        On Error GoTo ProcError

        If lKey < 0 Then
            lKey = lInMainID
        End If

        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
            If G_objService.DB_IsConnect Then
                ' SubCheckDelete also loads the record when it is not the current one, so the
                ' delete log below describes the receipt being deleted.
                If SubCheckDelete(lKey) = False Then
                    Exit Function
                End If
                If SubDeleteSubItems(lKey) = False Then
                    Exit Function
                End If

                Call ExecProcedure(G_objService, 200, 2, lKey, 0, "", "")
                ' Pre-receipts pointing at this receipt get InMainID -1, and their pre-commit
                ' flag, date and person are reset to the empty values.
                G_objService.DB_ExecUpdateSQL("Update WMSInPreMain Set InMainID=-1,PreCommitFlag=0,PreCommitDate='1900-01-01',PreCommitPersonNo='' Where InMainID='" & lKey & "'", False)
                Dim strDelete As String = "Delete From WMSInMain Where InMainID= " & lKey

                If G_objService.DB_ExecUpdateSQL(strDelete, False) Then
                    ' Links from B2CExpress and WMSOpOutSale are set to -1 only after the header
                    ' delete succeeds.
                    strDelete = "Update B2CExpress Set InMainID=-1 Where InMainID=" & lKey & vbCrLf
                    strDelete = strDelete & "Update WMSOpOutSale Set InMainID=-1 Where InMainID=" & lKey
                    G_objService.DB_ExecUpdateSQL(strDelete, False)
                    ' The log must be written before ClearData wipes the fields it reports.
                    Call SubMakeLogDelete()

                    lObjStatus = SysObjStatusConstants.SysObjStatus_New
                    Delete = True
                Else
                    strErrorMsg = "删除数据错误!"
                    GoTo ProcError
                End If
                Delete = True
            Else
                strErrorMsg = "没有数据库联结!"
                GoTo ProcError
            End If
        End If

        ClearData(False)

        Exit Function

ProcError:
        strErrorMsg = strErrorMsg + ErrorToString()
    End Function


    ''' <summary>
    ''' Deletes the receipt's pallets first and then its items, each through its own business
    ''' object. Returns False at the first failure with the child's error in ErrorMessage; deletions
    ''' already done remain.
    ''' </summary>
    Private Function SubDeleteSubItems(ByVal lKey As Integer) As Boolean
        Dim objInItem As WMSInItem
        Dim objPallet As New WMSPallet
        objPallet.SetService(G_objService)

        Dim objRs As Recordset
        Dim objRsPallet As Recordset
        objRsPallet = G_objService.DB_ExecSelectSQL("Select PalletID,LocationNo From WMSPallet Where InMainID='" & lKey & "' Order By LocationNo", False)
        ' Pallets are deleted in LocationNo order.
        While objRsPallet.EOF = False
            If objPallet.Delete(CInt(G_objService.SB_MyTrim(objRsPallet.Fields("PalletID").Value))) = False Then
                strErrorMsg = "删除WMSPallet错误！" & objPallet.ErrorMessage
                Return False
            End If
            objRsPallet.MoveNext()
        End While

        objInItem = New WMSInItem
        objInItem.SetService(G_objService)
        objRs = G_objService.DB_ExecSelectSQL("Select InItemID from WMSInItem Where InMainID=" & lKey, False)

        While objRs.EOF = False

            If objInItem.Delete(CInt(objRs.Fields("InItemID").Value)) = False Then
                strErrorMsg = "删除WMSInItem错误！" & objInItem.ErrorMessage
                Return False
            End If

            objRs.MoveNext()
        End While

        If Not objRs.EOF Then
        End If

        Return True

    End Function
    ''' <summary>
    ''' Fills the fields from one WMSInMain row and returns False when no row matches. It sets
    ''' neither InMainID nor the object status; LoadFromDB does that.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        '--------------------------------------------------------------------
        ' 读取数据
        '--------------------------------------------------------------------
        On Error GoTo ProcErr

        Dim objRs As Recordset
        objRs = G_objService.DB_ExecSelectSQL("Select * From WMSInMain Where InMainID = " & lKey, False)
        If objRs.EOF Then
            LoadDataFromDB = False
            objRs.Close()
            Exit Function
        End If
        LoadDataFromDB = True
        lInMainType = CInt(G_objService.SB_MyVal(objRs.Fields("InMainType").Value))
        strInMainCode = G_objService.SB_MyTrim(objRs.Fields("InMainCode").Value)
        dtInMainDate = G_objService.DB_MyDate(objRs.Fields("InMainDate").Value)
        strInMainTime = G_objService.SB_MyTrim(objRs.Fields("InMainTime").Value)
        cInMainQty = CDec(G_objService.SB_MyVal(objRs.Fields("InMainQty").Value))
        lInMainStatus = CInt(G_objService.SB_MyVal(objRs.Fields("InMainStatus").Value))
        strInMainNote = G_objService.SB_MyTrim(objRs.Fields("InMainNote").Value)
        dtMakingDate = G_objService.DB_MyDate(objRs.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRs.Fields("MakingPersonNo").Value)
        strInPersonNo = G_objService.SB_MyTrim(objRs.Fields("InPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRs.Fields("DepartmentNo").Value)
        lCommitFlag = CInt(G_objService.SB_MyVal(objRs.Fields("CommitFlag").Value))
        dtCommitDate = G_objService.DB_MyDate(objRs.Fields("CommitDate").Value)
        strCommitPersonNo = G_objService.SB_MyTrim(objRs.Fields("CommitPersonNo").Value)
        lConfirmFlag = CInt(G_objService.SB_MyVal(objRs.Fields("ConfirmFlag").Value))
        dtConfirmDate = G_objService.DB_MyDate(objRs.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(objRs.Fields("ConfirmPersonNo").Value)
        lHBillID = CInt(G_objService.SB_MyVal(objRs.Fields("HBillID").Value))
        lOrderBillID = CInt(G_objService.SB_MyVal(objRs.Fields("OrderBillID").Value))
        cInMainWT = CDec(G_objService.SB_MyVal(objRs.Fields("InMainWT").Value))
        cInMainVol = CDec(G_objService.SB_MyVal(objRs.Fields("InMainVol").Value))
        strInMainFlowNo = G_objService.SB_MyTrim(objRs.Fields("InMainFlowNo").Value)
        strWareHouseNo = G_objService.SB_MyTrim(objRs.Fields("WareHouseNo").Value)
        strOBLCode = G_objService.SB_MyTrim(objRs.Fields("OBLCode").Value)
        strVenderNo = G_objService.SB_MyTrim(objRs.Fields("VenderNo").Value)
        strInCustomerNo = G_objService.SB_MyTrim(objRs.Fields("InCustomerNo").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(objRs.Fields("FeeObjectNo").Value)
        cInMainPkgQty = CDec(G_objService.SB_MyVal(objRs.Fields("InMainPkgQty").Value))
        strInContractCode = G_objService.SB_MyTrim(objRs.Fields("InContractCode").Value)
        strVenderContactor = G_objService.SB_MyTrim(objRs.Fields("VenderContactor").Value)
        strVenderTel = G_objService.SB_MyTrim(objRs.Fields("VenderTel").Value)
        strVenderFax = G_objService.SB_MyTrim(objRs.Fields("VenderFax").Value)
        strVenderEmail = G_objService.SB_MyTrim(objRs.Fields("VenderEmail").Value)
        strCustomerContactor = G_objService.SB_MyTrim(objRs.Fields("CustomerContactor").Value)
        strCustomerTel = G_objService.SB_MyTrim(objRs.Fields("CustomerTel").Value)
        strCustomerFax = G_objService.SB_MyTrim(objRs.Fields("CustomerFax").Value)
        strCustomerEmail = G_objService.SB_MyTrim(objRs.Fields("CustomerEmail").Value)
        lInMainCarType = CInt(G_objService.SB_MyVal(objRs.Fields("InMainCarType").Value))
        strInMainCarNum = G_objService.SB_MyTrim(objRs.Fields("InMainCarNum").Value)
        cInMainOutQty = CDec(G_objService.SB_MyVal(objRs.Fields("InMainOutQty").Value))
        strInMainDriverName = G_objService.SB_MyTrim(objRs.Fields("InMainDriverName").Value)
        strInMainDriverTel = G_objService.SB_MyTrim(objRs.Fields("InMainDriverTel").Value)
        strInMainOrder = G_objService.SB_MyTrim(objRs.Fields("InMainOrder").Value)
        strInMainPOCode = G_objService.SB_MyTrim(objRs.Fields("InMainPOCode").Value)
        lInMainPalletCount = CInt(G_objService.SB_MyVal(objRs.Fields("InMainPalletCount").Value))
        strBuyAgentNo = G_objService.SB_MyTrim(objRs.Fields("BuyAgentNo").Value)
        strBuyAgentContactor = G_objService.SB_MyTrim(objRs.Fields("BuyAgentContactor").Value)
        strBuyAgentTel = G_objService.SB_MyTrim(objRs.Fields("BuyAgentTel").Value)
        strBuyAgentFax = G_objService.SB_MyTrim(objRs.Fields("BuyAgentFax").Value)
        strBuyAgentEmail = G_objService.SB_MyTrim(objRs.Fields("BuyAgentEmail").Value)
        strVenderName = G_objService.SB_MyTrim(objRs.Fields("VenderName").Value)
        strVenderContactorName = G_objService.SB_MyTrim(objRs.Fields("VenderContactorName").Value)
        strBuyAgentName = G_objService.SB_MyTrim(objRs.Fields("BuyAgentName").Value)
        strBuyAgentContactorName = G_objService.SB_MyTrim(objRs.Fields("BuyAgentContactorName").Value)
        strTruckCompanyName = G_objService.SB_MyTrim(objRs.Fields("TruckCompanyName").Value)
        strCustomerCode = G_objService.SB_MyTrim(objRs.Fields("CustomerCode").Value)
        strTransportCode = G_objService.SB_MyTrim(objRs.Fields("TransportCode").Value)
        strInBarCode = G_objService.SB_MyTrim(objRs.Fields("InBarCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objRs.Fields("InvoiceCode").Value)
        dtStatusDate = G_objService.DB_MyDate(objRs.Fields("StatusDate").Value)
        strStatusPersonNo = G_objService.SB_MyTrim(objRs.Fields("StatusPersonNo").Value)
        lWMSInnerType = CInt(G_objService.SB_MyVal(objRs.Fields("WMSInnerType").Value))
        cInMainFeeWT = CDec(G_objService.SB_MyVal(objRs.Fields("InMainFeeWT").Value))
        strInFeeGrpNo = G_objService.SB_MyTrim(objRs.Fields("InFeeGrpNo").Value)
        dtFeeStartDate = G_objService.DB_MyDate(objRs.Fields("FeeStartDate").Value)
        lInFeePayType = CInt(G_objService.SB_MyVal(objRs.Fields("InFeePayType").Value))
        lImExType = CInt(G_objService.SB_MyVal(objRs.Fields("ImExType").Value))
        strInCostGrpNo = G_objService.SB_MyTrim(objRs.Fields("InCostGrpNo").Value)
        dtOrderInDate = G_objService.DB_MyDate(objRs.Fields("OrderInDate").Value)
        lInMainPrtFlag = CInt(G_objService.SB_MyVal(objRs.Fields("InMainPrtFlag").Value))
        dtInMainPrtDate = G_objService.DB_MyDate(objRs.Fields("InMainPrtDate").Value)
        strInMainPrtPerson = G_objService.SB_MyTrim(objRs.Fields("InMainPrtPerson").Value)
        strPledgeeObjectNo = G_objService.SB_MyTrim(objRs.Fields("PledgeeObjectNo").Value)

        objRs.Close()
        Exit Function

ProcErr:
        If Not objRs Is Nothing AndAlso objRs.State = ADODB.ObjectStateEnum.adStateOpen Then objRs.Close()
        LoadDataFromDB = False
        strErrorMsg = strErrorMsg + ErrorToString()
        Exit Function
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column, keyed on the current InMainID. Dates go out as
    ''' yyyy-MM-dd HH:mm:ss, strings go through SB_FormatSQLString, and numbers are concatenated as
    ''' they are.
    ''' </summary>
    Friend Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update WMSInMain Set "
        strSQL = strSQL & "InMainType=" & lInMainType & ","
        strSQL = strSQL & "InMainCode='" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        strSQL = strSQL & "InMainDate='" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainTime='" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        strSQL = strSQL & "InMainQty=" & cInMainQty & ","
        strSQL = strSQL & "InMainStatus=" & lInMainStatus & ","
        strSQL = strSQL & "InMainNote='" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "InPersonNo='" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "CommitFlag=" & lCommitFlag & ","
        strSQL = strSQL & "CommitDate='" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CommitPersonNo='" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & "ConfirmFlag=" & lConfirmFlag & ","
        strSQL = strSQL & "ConfirmDate='" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConfirmPersonNo='" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "InMainWT=" & cInMainWT & ","
        strSQL = strSQL & "InMainVol=" & cInMainVol & ","
        strSQL = strSQL & "InMainFlowNo='" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "WareHouseNo='" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "OBLCode='" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "VenderNo='" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "InCustomerNo='" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & "InMainPkgQty=" & cInMainPkgQty & ","
        strSQL = strSQL & "InContractCode='" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "VenderContactor='" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "VenderTel='" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "VenderFax='" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "VenderEmail='" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "CustomerContactor='" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "CustomerTel='" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "CustomerFax='" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "CustomerEmail='" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & "InMainCarType=" & lInMainCarType & ","
        strSQL = strSQL & "InMainCarNum='" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & "InMainOutQty=" & cInMainOutQty & ","
        strSQL = strSQL & "InMainDriverName='" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "InMainDriverTel='" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "InMainOrder='" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "InMainPOCode='" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & "InMainPalletCount=" & lInMainPalletCount & ","
        strSQL = strSQL & "BuyAgentNo='" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "BuyAgentContactor='" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "BuyAgentTel='" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "BuyAgentFax='" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "BuyAgentEmail='" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "VenderName='" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "VenderContactorName='" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "BuyAgentName='" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "BuyAgentContactorName='" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "TruckCompanyName='" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "TransportCode='" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "InBarCode='" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "StatusDate='" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "StatusPersonNo='" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & "WMSInnerType=" & lWMSInnerType & ","
        strSQL = strSQL & "InMainFeeWT=" & cInMainFeeWT & ","
        strSQL = strSQL & "FeeStartDate='" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InFeeGrpNo='" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & "InFeePayType=" & lInFeePayType & ","
        strSQL = strSQL & "ImExType=" & lImExType & ","
        strSQL = strSQL & "InCostGrpNo='" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "OrderInDate='" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainPrtFlag=" & lInMainPrtFlag & ","
        strSQL = strSQL & "InMainPrtDate='" & Format(dtInMainPrtDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "InMainPrtPerson='" & G_objService.SB_FormatSQLString(strInMainPrtPerson) & "',"
        ' The last column has no trailing comma; keep it that way when adding a column.
        strSQL = strSQL & "PledgeeObjectNo='" & G_objService.SB_FormatSQLString(strPledgeeObjectNo) & "'"

        strSQL = strSQL & " Where InMainID=" & lInMainID

        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must keep the same order and count. InMainID is not in
    ''' the list.
    ''' </summary>
    Friend Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into WMSInMain ("
        strSQL = strSQL & "InMainType,"
        strSQL = strSQL & "InMainCode,"
        strSQL = strSQL & "InMainDate,"
        strSQL = strSQL & "InMainTime,"
        strSQL = strSQL & "InMainQty,"
        strSQL = strSQL & "InMainStatus,"
        strSQL = strSQL & "InMainNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "InPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "CommitFlag,"
        strSQL = strSQL & "CommitDate,"
        strSQL = strSQL & "CommitPersonNo,"
        strSQL = strSQL & "ConfirmFlag,"
        strSQL = strSQL & "ConfirmDate,"
        strSQL = strSQL & "ConfirmPersonNo,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "InMainWT,"
        strSQL = strSQL & "InMainVol,"
        strSQL = strSQL & "InMainFlowNo,"
        strSQL = strSQL & "WareHouseNo,"
        strSQL = strSQL & "OBLCode,"
        strSQL = strSQL & "VenderNo,"
        strSQL = strSQL & "InCustomerNo,"
        strSQL = strSQL & "FeeObjectNo,"
        strSQL = strSQL & "InMainPkgQty,"
        strSQL = strSQL & "InContractCode,"
        strSQL = strSQL & "VenderContactor,"
        strSQL = strSQL & "VenderTel,"
        strSQL = strSQL & "VenderFax,"
        strSQL = strSQL & "VenderEmail,"
        strSQL = strSQL & "CustomerContactor,"
        strSQL = strSQL & "CustomerTel,"
        strSQL = strSQL & "CustomerFax,"
        strSQL = strSQL & "CustomerEmail,"
        strSQL = strSQL & "InMainCarType,"
        strSQL = strSQL & "InMainCarNum,"
        strSQL = strSQL & "InMainOutQty,"
        strSQL = strSQL & "InMainDriverName,"
        strSQL = strSQL & "InMainDriverTel,"
        strSQL = strSQL & "InMainOrder,"
        strSQL = strSQL & "InMainPOCode,"
        strSQL = strSQL & "InMainPalletCount,"
        strSQL = strSQL & "BuyAgentNo,"
        strSQL = strSQL & "BuyAgentContactor,"
        strSQL = strSQL & "BuyAgentTel,"
        strSQL = strSQL & "BuyAgentFax,"
        strSQL = strSQL & "BuyAgentEmail,"
        strSQL = strSQL & "VenderName,"
        strSQL = strSQL & "VenderContactorName,"
        strSQL = strSQL & "BuyAgentName,"
        strSQL = strSQL & "BuyAgentContactorName,"
        strSQL = strSQL & "TruckCompanyName,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "TransportCode,"
        strSQL = strSQL & "InBarCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "StatusDate,"
        strSQL = strSQL & "StatusPersonNo,"
        strSQL = strSQL & "WMSInnerType,"
        strSQL = strSQL & "InMainFeeWT,"
        strSQL = strSQL & "FeeStartDate,"
        strSQL = strSQL & "InFeeGrpNo,"
        strSQL = strSQL & "InFeePayType,"
        strSQL = strSQL & "ImExType,"
        strSQL = strSQL & "InCostGrpNo,"
        strSQL = strSQL & "OrderInDate,"
        strSQL = strSQL & "InMainPrtFlag,"
        strSQL = strSQL & "InMainPrtDate,"
        strSQL = strSQL & "InMainPrtPerson,"
        strSQL = strSQL & "PledgeeObjectNo"

        strSQL = strSQL & ") Values("
        strSQL = strSQL & lInMainType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCode) & "',"
        strSQL = strSQL & "'" & Format(dtInMainDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainTime) & "',"
        strSQL = strSQL & cInMainQty & ","
        strSQL = strSQL & lInMainStatus & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lCommitFlag & ","
        strSQL = strSQL & "'" & Format(dtCommitDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCommitPersonNo) & "',"
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL & "'" & Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConfirmPersonNo) & "',"
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & cInMainWT & ","
        strSQL = strSQL & cInMainVol & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainFlowNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strWareHouseNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCustomerNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & cInMainPkgQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInContractCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerEmail) & "',"
        strSQL = strSQL & lInMainCarType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainCarNum) & "',"
        strSQL = strSQL & cInMainOutQty & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainDriverTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainOrder) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInMainPOCode) & "',"
        strSQL = strSQL & lInMainPalletCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactor) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentTel) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentFax) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentEmail) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVenderContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBuyAgentContactorName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTruckCompanyName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransportCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInBarCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & Format(dtStatusDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strStatusPersonNo) & "',"
        strSQL = strSQL & lWMSInnerType & ","
        strSQL = strSQL & cInMainFeeWT & ","
        strSQL = strSQL & "'" & Format(dtFeeStartDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInFeeGrpNo) & "',"
        strSQL = strSQL & lInFeePayType & ","
        strSQL = strSQL & lImExType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInCostGrpNo) & "',"
        strSQL = strSQL & "'" & Format(dtOrderInDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lInMainPrtFlag & ","
        strSQL = strSQL & "'" & Format(dtInMainPrtDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' These two read through the properties, which return the same fields.
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(InMainPrtPerson) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(PledgeeObjectNo) & "'"
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function

#Region "公有函数"
    ''' <summary>
    ''' Resets the object to a new, empty receipt: IDs -1, numbers 0, strings empty, and dates
    ''' 1900-01-01 as the empty date.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatus_New

        lInMainID = -1
        lInMainType = 0
        strInMainCode = ""
        dtInMainDate = CDate("1900-01-01")
        strInMainTime = ""
        cInMainQty = 0
        lInMainStatus = 0
        strInMainNote = ""
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        strInPersonNo = ""
        strDepartmentNo = ""
        lCommitFlag = 0
        dtCommitDate = CDate("1900-01-01")
        strCommitPersonNo = ""
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        lHBillID = -1
        lOrderBillID = -1
        cInMainWT = 0
        cInMainVol = 0
        strInMainFlowNo = ""
        strWareHouseNo = ""
        strOBLCode = ""
        strVenderNo = ""
        strInCustomerNo = ""
        strFeeObjectNo = ""
        cInMainPkgQty = 0
        strInContractCode = ""
        strVenderContactor = ""
        strVenderTel = ""
        strVenderFax = ""
        strVenderEmail = ""
        strCustomerContactor = ""
        strCustomerTel = ""
        strCustomerFax = ""
        strCustomerEmail = ""
        lInMainCarType = 0
        strInMainCarNum = ""
        cInMainOutQty = 0
        strInMainDriverName = ""
        strInMainDriverTel = ""
        strInMainOrder = ""
        strInMainPOCode = ""
        lInMainPalletCount = 0
        strBuyAgentNo = ""
        strBuyAgentContactor = ""
        strBuyAgentTel = ""
        strBuyAgentFax = ""
        strBuyAgentEmail = ""
        strVenderName = ""
        strVenderContactorName = ""
        strBuyAgentName = ""
        strBuyAgentContactorName = ""
        strTruckCompanyName = ""
        strCustomerCode = ""
        strTransportCode = ""
        strInBarCode = ""
        strInvoiceCode = ""
        dtStatusDate = CDate("1900-01-01")
        strStatusPersonNo = ""
        lWMSInnerType = 0
        cInMainFeeWT = 0
        strInFeeGrpNo = ""
        dtFeeStartDate = CDate("1900-01-01")
        lInFeePayType = 0
        lImExType = 0
        strInCostGrpNo = ""
        dtOrderInDate = CDate("1900-01-01")
        lInMainPrtFlag = 0
        dtInMainPrtDate = CDate("1900-01-01")
        strInMainPrtPerson = ""
        strPledgeeObjectNo = ""

    End Sub

#End Region

#Region "私有处理程序"

    ''' <summary>
    ''' Reads the current fields, so it has to run before they are cleared.
    ''' </summary>
    Private Sub SubMakeLogDelete()
        Dim strLog As String

        strLog = "删除实际入库(Delete WMSInMain)! -- ID=" & Trim(lInMainID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLog = strLog & " 客户订单号=" & Trim(strInMainCode) & "," & Trim(strTransportCode) & "," & Trim(strCustomerCode) & "|"
        strLog = strLog & " 制单日期=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"

        strLog = strLog & " 所属仓库=" & Trim(strWareHouseNo) & ",所属客户=" & Trim(strInCustomerNo) & "|"
        strLog = strLog & " 入库件数=" & cInMainQty & "|"
        strLog = strLog & " 分公司=" & Trim(strDepartmentNo) & "|"

        G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strLog, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
    End Sub

    ''' <summary>
    ''' Logs the changed fields of an existing receipt. It reloads the stored row to compare
    ''' against, so it has to run before that row is overwritten. It runs only when a setter that
    ''' sets bContentChange was used, and it compares only the fields listed here.
    ''' </summary>
    Private Sub SubMakeLogUpdate()
        Dim strLog As String
        Dim objBak As WMSInMain
        If lInMainID > 0 And bContentChange Then
            objBak = New WMSInMain
            objBak.SetService(G_objService)
            objBak.LoadFromDB(lInMainID)

            strLog = "修改实际入库信息(Update WMSInMain)! ID=" & lInMainID.ToString
            If objBak.InMainCode <> strInMainCode Then
                strLog = strLog & " 入库编号:" & objBak.InMainCode & "—>" & strInMainCode
            End If
            If objBak.InMainDate <> dtInMainDate Then
                strLog = strLog & " 入库日期:" & objBak.InMainDate & "—>" & dtInMainDate
            End If
            If objBak.InMainQty <> cInMainQty Then
                strLog = strLog & " 合计PCS:" & objBak.InMainQty & "—>" & cInMainQty
            End If
            If objBak.WareHouseNo <> strWareHouseNo Then
                strLog = strLog & " 操作仓库:" & objBak.WareHouseNo & "—>" & strWareHouseNo
            End If
            If objBak.InCustomerNo <> strInCustomerNo Then
                strLog = strLog & " 委托客户:" & objBak.InCustomerNo & "—>" & strInCustomerNo
            End If
            If objBak.BuyAgentName <> strBuyAgentName Then
                strLog = strLog & " 送货单位:" & objBak.BuyAgentName & "—>" & strBuyAgentName
            End If
            If objBak.TruckCompanyName <> strTruckCompanyName Then
                strLog = strLog & " 运输公司:" & objBak.TruckCompanyName & "—>" & strTruckCompanyName
            End If
            If objBak.TransportCode <> strTransportCode Then
                strLog = strLog & " 运单号:" & objBak.TransportCode & "—>" & strTransportCode
            End If
            If objBak.CustomerCode <> strCustomerCode Then
                strLog = strLog & " 客户订单号:" & objBak.CustomerCode & "—>" & strCustomerCode
            End If
            If objBak.InFeeGrpNo <> strInFeeGrpNo Then
                strLog = strLog & " 收入模板:" & objBak.InFeeGrpNo & "—>" & strInFeeGrpNo
            End If
            If objBak.InCostGrpNo <> strInCostGrpNo Then
                strLog = strLog & " 成本模板:" & objBak.InCostGrpNo & "—>" & strInCostGrpNo
            End If

            G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, strLog, lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
        End If
    End Sub


    Private Sub SetDefaultNew()
        ClearData(False)
    End Sub
    ''' <summary>
    ''' Only Exist moves to ExistChanged; New and the changed states stay as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        '---------------------------------------------------------
        ' 设置对象状态
        '---------------------------------------------------------
        Select Case lObjStatus
            Case SysObjStatusConstants.SysObjStatus_New

            Case SysObjStatusConstants.SysObjStatus_NewChanged

            Case SysObjStatusConstants.SysObjStatus_Exist
                lObjStatus = SysObjStatusConstants.SysObjStatus_ExistChanged
            Case SysObjStatusConstants.SysObjStatus_ExistChanged

        End Select

    End Sub
    ''' <summary>
    ''' Rebuilds the header totals from the items. ISNULL makes a receipt with no items total 0, and
    ''' items of 10 and 5 give InMainQty 15. Keys of 0 or below do nothing.
    ''' </summary>
    Public Sub CheckTotal(ByVal lKeyID As Integer)
        Dim strSQL As String
        If lKeyID > 0 Then
            strSQL = "Update WMSInMain Set InMainQty=(Select ISNULL(SUM(InItemQty), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL = strSQL & "InMainOutQty=(Select ISNULL(SUM(InItemOutQty), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL = strSQL & "InMainVol=(Select ISNULL(SUM(InItemTolVol), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL = strSQL & "InMainWT=(Select ISNULL(SUM(InItemTolWT), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID),"
            strSQL = strSQL & "InMainPkgQty=(Select ISNULL(SUM(InPackageQty), 0) From WMSInItem Where WMSInItem.InMainID=WMSInMain.InMainID)"
            ' Pallet count is refreshed only when system value 21039 is positive; otherwise the
            ' stored count stays.
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21039)) > 0 Then
                strSQL = strSQL & ",InMainPalletCount=(Select Count(*) From WMSPallet Where WMSPallet.InMainID=WMSInMain.InMainID)"
            End If
            strSQL = strSQL & " Where WMSInMain.InMainID=" & lKeyID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    ''' <summary>
    ''' Fills the flow number and barcode only when they are empty, so saving again keeps the
    ''' existing numbers.
    ''' </summary>
    Private Sub SubSetFlowNo()
        If strInMainFlowNo.Length = 0 Then
            strInMainFlowNo = G_objService.FL_GenerateFlowNo(1000, "")
        End If
        If strInBarCode.Length = 0 Then
            strInBarCode = G_objService.FL_GenerateFlowNo(1012, "")
        End If
    End Sub

    ''' <summary>
    ''' Rejects keys of 0 or below, which is stricter than Delete, where 0 passes through. Loading
    ''' the target replaces this object's fields with that record.
    ''' </summary>
    Private Function SubCheckDelete(ByVal lKey As Integer) As Boolean
        Dim objRsTmp As Recordset
        Dim strSQL As String

        If lKey <= 0 Then
            strErrorMsg = "lInMainID错误!"
            Return False
        End If
        If Not (lObjStatus = SysObjStatusConstants.SysObjStatus_Exist And lKey = lInMainID) Then
            If Not LoadFromDB(lKey) Then
                strErrorMsg = "lInMainID装载数据错误!"
                Return False
            End If
        End If

        ' Any positive ConfirmFlag counts as completed.
        If lConfirmFlag > 0 Then
            strErrorMsg = "此入库已完成,不能删除!"
            Return False
        End If


        ' Any out item tied to an item of this receipt blocks the delete.
        strSQL = "Select WMSOutItem.OutItemID From WMSOutItem,WMSInItem,WMSInMain Where WMSOutItem.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=WMSInMain.InMainID And (WMSInMain.InMainID=" & lKey & ")"
        objRsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsTmp.EOF Then
            strErrorMsg = "此入库信息有已出库记录,不能删除!"
            objRsTmp.Close()
            Return False
        End If
        objRsTmp.Close()

        ' Any fee row on the receipt also blocks the delete.
        strSQL = "Select SvcOrderFee.OrderFeeID From SvcOrderFee Where (SvcOrderFee.InMainID=" & lKey & ")"
        objRsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)
        If Not objRsTmp.EOF Then
            strErrorMsg = "此入库信息有费用记录,不能删除!"
            objRsTmp.Close()
            Return False
        End If
        objRsTmp.Close()

        Return True
    End Function

#End Region

#Region "入库功能"
    ''' <summary>
    ''' Marks goods as received. LoadDataFromDB reads the record into this object's fields but does
    ''' not set InMainID or the object status. Any failed check returns False with ErrorMessage set.
    ''' </summary>
    Public Function MakeInCommit(ByVal lKeyID As Integer) As Boolean
        Dim objRsTmp As Recordset
        Dim objRs As Recordset
        Dim strSQL As String
        If LoadDataFromDB(lKeyID) = False Then
            strErrorMsg = "装载数据错误！"
            MakeInCommit = False
            Exit Function
        End If
        lInMainID = lKeyID

        ' Warehouse and customer must both be filled before receipt.
        If strWareHouseNo.Length = 0 Or strInCustomerNo.Length = 0 Then
            strErrorMsg = "入库客户和仓库信息不能为空，请检查！"
            MakeInCommit = False
            Exit Function
        End If

        ' A receipt already committed cannot be committed again.
        If lCommitFlag = 1 Then
            strErrorMsg = "该订单已确认收货，不可重复进行操作！"
            MakeInCommit = False
            Exit Function
        End If

        ' A receipt with no items cannot be received.
        strSQL = "SELECT InItemID FROM WMSInItem WHERE InMainID=" & lKeyID
        objRs = G_objService.DB_ExecSelectSQL(strSQL, False)
        If objRs.EOF = True Then
            strErrorMsg = "该入库信息下没有货物，不可确认收货！"
            MakeInCommit = False
            Exit Function
        End If

        ' This is the same pallet-against-item check as in MakeInConfirm: every item must be fully
        ' on pallets at a location listed in MTLocation.
        strSQL = "Select InItemQty," & _
                 "(Select SUM(PalletInCount)" & _
                 " From WMSPallet,WMSPalletDtl,MTLocation" & _
                 " where WMSPallet.LocationNo=MTLocation.LocationNo" & _
                 " And WMSPallet.PalletID=WMSPalletDtl.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID)" & _
                 " As PltQty" & _
                 " From WMSInItem Where WMSInItem.InMainID=" & lKeyID
        objRsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        While (objRsTmp.EOF = False)
            If G_objService.SB_MyVal(objRsTmp.Fields(0).Value) <> G_objService.SB_MyVal(objRsTmp.Fields(1).Value) Then
                strErrorMsg = "上架错误，货物PCS与上架PCS不一致，不可完成！"
                MakeInCommit = False
                Exit Function
            End If

            objRsTmp.MoveNext()
        End While

        ' The committing person is the value of LG_GetParaStr(101), which this class uses as the
        ' person number throughout.
        strSQL = "Update WMSInMain Set CommitFlag=1,CommitDate=GETDATE(),CommitPersonNo='" & G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101)) & "' Where InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "确认收货(CommitFlag) N->Y", lOrderBillID, -1, lInMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            MakeInCommit = True
        Else
            strErrorMsg = G_objService.ErrorMessage
            MakeInCommit = False
        End If


    End Function

    ''' <summary>
    ''' Reverses MakeInCommit. The record is read into objBak, so this object's fields stay as they
    ''' were. Cancelling is refused while the receipt is completed; completion has to be undone
    ''' first.
    ''' </summary>
    Public Function MakeInCommitCancel(ByVal lKeyID As Integer) As Boolean
        Dim objBak As New WMSInMain
        Dim strSQL As String
        Dim bReturn As Boolean = False

        objBak.SetService(G_objService)

        If Not objBak.LoadFromDB(lKeyID) Then
            strErrorMsg = "lInMainID装载数据错误!"
            Return False
        End If
        If objBak.CommitFlag = 0 Then
            strErrorMsg = "此入库计划当前状态为未确认收货！"
            Return False
        End If

        If objBak.ConfirmFlag = 1 Then
            strErrorMsg = "已经入库完成，不可取消确认收货！如要操作请先取消入库完成！"
            Return False
        End If

        ' The date is reset to 1900-01-01 and the person to empty, the same empty values ClearData
        ' uses.
        strSQL = "Update WMSInMain Set CommitFlag=0,CommitDate='1900-01-01',CommitPersonNo='' Where InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "取消确认收货(CommitFlag) Y->N", objBak.OrderBillID, -1, objBak.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", "")
            Return True
        End If

        ' When the update fails, the service's error is copied and False is returned.
        strErrorMsg = G_objService.ErrorMessage

Proc_Exit:
        Return bReturn

    End Function

    ''' <summary>
    ''' 完成入库信息
    ''' </summary>
    ''' <param name="lKeyID">入库ID</param>
    ''' <param name="strMakingPreson">制单人</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeInConfirm(ByVal lKeyID As Integer, Optional ByVal strMakingPreson As String = "") As Boolean

        ' Completes the receipt in order: quantity checks, item and header confirmation, pallet
        ' clearing and freezing, location occupancy, then fees and notifications. The record is
        ' read into objBak, so the load does not change this object's own fields. Returns True
        ' once the header update succeeds.
        Dim bFlag As Boolean = False
        Dim objRs As Recordset, objRsTmp As Recordset
        Dim strSQL As String = ""
        Dim objBak As New WMSInMain
        objBak.SetService(G_objService)

        If objBak.LoadFromDB(lKeyID) = False Then
            strErrorMsg = "lInMainID装载数据错误!"
            MakeInConfirm = False
            Exit Function
        End If
        ' InMainQty is the stored total here; CheckTotal recalculates it only after completion.
        If objBak.InMainQty <= 0 Then
            strErrorMsg = "入库记录中没有货物，不可完成！"
            MakeInConfirm = False
            Exit Function
        End If
        If objBak.ConfirmFlag > 0 Then
            strErrorMsg = "此入库已完成，不可重复操作！"
            MakeInConfirm = False
            Exit Function
        End If

        ' For each item, InItemQty must equal the sum of PalletInCount on pallets whose LocationNo
        ' joins to MTLocation, so a pallet without a listed location does not count. For example,
        ' an item of 100 on located pallets of 60 and 40 passes, while 60 alone fails.
        strSQL = "Select InItemQty," & _
                 "(Select SUM(PalletInCount)" & _
                 " From WMSPallet,WMSPalletDtl,MTLocation" & _
                 " where WMSPallet.LocationNo=MTLocation.LocationNo" & _
                 " And WMSPallet.PalletID=WMSPalletDtl.PalletID And WMSPalletDtl.InItemID=WMSInItem.InItemID)" & _
                 " As PltQty" & _
                 " From WMSInItem Where WMSInItem.InMainID=" & lKeyID
        objRsTmp = G_objService.DB_ExecSelectSQL(strSQL, False)

        While (objRsTmp.EOF = False)
            If G_objService.SB_MyVal(objRsTmp.Fields(0).Value) <> G_objService.SB_MyVal(objRsTmp.Fields(1).Value) Then
                strErrorMsg = "上架错误，货物PCS与上架PCS不一致，不可完成！"
                Return False
            End If

            objRsTmp.MoveNext()
        End While

        ' Only items that have serial rows come back from this grouped join, and a zero sum is
        ' skipped, so items without serial numbers pass. For example, an item of 50 whose serial
        ' rows sum to 48 fails.
        objRs = G_objService.DB_ExecSelectSQL("Select SUM(DtlQty),WMSInItem.InItemQty  from WMSInItemDtl,WMSInItem Where WMSInItemDtl.InItemID=WMSInItem.InItemID  and WMSInItem.InMainID=" & lKeyID & "  group by WMSInItemDtl.InItemID,WMSInItem.InItemQty", False)
        While objRs.EOF = False
            If G_objService.SB_MyVal(objRs.Fields(0).Value) > 0 Then
                If G_objService.SB_MyVal(objRs.Fields(0).Value) <> G_objService.SB_MyVal(objRs.Fields(1).Value) Then
                    strErrorMsg = "入库货物序列号数量不一致,请检查!"
                    Return False
                End If
            End If
            objRs.MoveNext()
        End While

        ' The same rule applies per pallet detail: when serial rows exist, their DtlQty sum must
        ' equal that detail's PalletInCount.
        objRs = G_objService.DB_ExecSelectSQL("Select SUM(DtlQty) AS QtyBarCode,WMSPalletDtl.PalletInCount From WMSInItemDtl,WMSPalletDtl,WMSInItem Where WMSInItemDtl.PalletDtlID=WMSPalletDtl.PalletDtlID And WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=" & lKeyID & " Group by WMSPalletDtl.PalletDtlID,WMSPalletDtl.PalletInCount", False)
        While objRs.EOF = False
            If G_objService.SB_MyVal(objRs.Fields(0).Value) > 0 Then
                If G_objService.SB_MyVal(objRs.Fields("QtyBarCode").Value) <> G_objService.SB_MyVal(objRs.Fields("PalletInCount").Value) Then
                    strErrorMsg = "托盘明细PCS与序列号个数不一致,请检查!"
                    Return False
                End If
            End If
            objRs.MoveNext()
        End While

        ' The person number is formatted once and reused in every statement below.
        Dim strUserNo As String = G_objService.SB_FormatSQLString(G_objService.LG_GetParaStr(101))

        ' Only items still unconfirmed get the date and person, so items already confirmed one by
        ' one through MakeItemConfirm keep their earlier stamp.
        Call G_objService.DB_ExecUpdateSQL("Update WMSInItem Set ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & strUserNo & "' Where ConfirmFlag=0 And InMainID=" & lKeyID, False)

        ' The rest of the completion runs only if this header update succeeds.
        strSQL = "Update WMSInMain set InMainStatus=10,ConfirmFlag=1,ConfirmDate=GetDate(),ConfirmPersonNo='" & strUserNo & "',StatusDate=GetDate(),StatusPersonNo='" & strUserNo & "' Where InMainID=" & lKeyID
        If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
            ' These statements are joined with semicolons and sent in one call. The fee-date
            ' statement copies InMainDate into every item, and the type 4 statement is appended
            ' after it so that its ArriveDate overrides FeeBeginDate.
            strSQL = "Update WMSPallet Set ChangeDate=GetDate(),PltFreezeFlag=" & 10 & " Where PalletID In (Select PalletID From WMSPalletDtl,WMSInItem Where WMSPalletDtl.InItemID=WMSInItem.InItemID And WMSInItem.InMainID=" & lKeyID & ");"
            strSQL = strSQL & "Update WMSPallet Set ClearFlag=1,ClearDate=GetDate(),ClearPersonNo='" & strUserNo & "' Where ClearFlag=0 And (WMSPallet.InMainID=" & lKeyID & ");"
            strSQL = strSQL & "Update WMSInItem Set FeeStkInDate=InMainDate,FeeBeginDate=InMainDate From WMSInItem,WMSInMain Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.InMainID=" & lKeyID & ";"
            If (objBak.InMainType = 4) Then
                strSQL = strSQL & "Update WMSInItem Set WMSInItem.FeeBeginDate = SvcOrderBill.ArriveDate From  WMSInItem,WMSInMain,SvcOrderBill Where WMSInItem.InMainID=WMSInMain.InMainID And WMSInMain.OrderBillID=SvcOrderBill.OrderBillID And OBLInnerType=200 And WMSInMain.InMainID =" & lKeyID & ";"
            End If
            G_objService.DB_ExecUpdateSQL(strSQL, False)

            Dim strLocationList As String = ""
            Dim objLocation As New MTLocation, objRs_Pallet As Recordset
            objLocation.SetService(G_objService)

            objRs_Pallet = New Recordset

            ' A static cursor makes RecordCount exact for sizing the arrays below. With no pallets
            ' RecordCount is 0 and both arrays are empty.
            G_objService.DB_GetRecordSet(objRs_Pallet, "Select PalletID,LocationNo From WMSPallet Where InMainID=" & lKeyID, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

            Dim strLocationArray(objRs_Pallet.RecordCount - 1) As String
            Dim lPalletArray(objRs_Pallet.RecordCount - 1) As Integer
            Dim i As Integer = 0
            While Not objRs_Pallet.EOF
                ' The location and pallet arrays are parallel: index i of each comes from the same
                ' row.
                strLocationArray(i) = G_objService.SB_MyTrim(objRs_Pallet.Fields("LocationNo").Value)
                lPalletArray(i) = CInt(G_objService.SB_MyVal(objRs_Pallet.Fields("PalletID").Value))
                i = i + 1
                objRs_Pallet.MoveNext()
            End While
            objLocation.MakeLocationOccupy(strLocationArray, 0, lPalletArray)

            Call SubExecScript(G_objService, 98100, lKeyID, -1, -1)
            Call G_MakeLogWMS(G_objService, SysLogType.Log_WMS_InMain, "入库完成(ConfirmFlag):N->Y", objBak.OrderBillID, -1, objBak.InMainID, -1, -1, -1, -1, -1, -1, -1, -1, "", "", strMakingPreson)
            ' From here on the result is True; failures in the fee and push steps below do not
            ' change it.
            bFlag = True
            ' Totals are rebuilt after the item and pallet updates above.
            Call CheckTotal(lKeyID)
            ' The order-bill check runs only for receipts linked to an order bill.
            If objBak.OrderBillID > 0 Then
                Dim obj As New WMSFunMain
                obj.SetService(G_objService)
                obj.MakeCheckOBLIn(0, objBak.OrderBillID)
            End If

            'WMSInner_ZB And  WMSInner_YX
            If Not (objBak.InMainType = 5 Or objBak.InMainType = 12) Then
                ' Types 5 and 12 never create fees here. For the others, system value 21036
                ' switches fee creation on and 21037 sets the bAmount passed to MakeFee.
                If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21036)) > 0 Then
                    Dim bAmount As Boolean = False
                    If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21037)) > 0 Then
                        bAmount = True
                    End If
                    Call MakeFee(lKeyID, bAmount)
                End If
            End If

            ' Type 5 gets no push.
            If Not objBak.InMainType = 5 Then
                ' Push errors and exceptions are only written to the debug log, so a failed
                ' notification never fails the completion.
                Try
                    Dim WXPush As New WMSWeChatMsgPush
                    WXPush.SetService(G_objService)
                    If Not WXPush.MakeInMainCompletePush(objBak.InMainID) Then
                        G_objService.Sys_WriteDebug("WXPushErr--已收货", "微信推送失败," & WXPush.ErrorMessage)
                    End If
                Catch Ex As Exception
                    G_objService.Sys_WriteDebug("WXPush--已收货", Ex.Message)
                End Try
            End If

        End If

        Return bFlag

    End Function

    ''' <summary>
    ''' 货物完成
    ''' </summary>
    ''' <param name="lInItemID">入库记录ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeItemConfirm(ByVal lInItemID As Integer) As Boolean
        'WMSInItem
        'WmsInItemDtl
        'WMSPallet
        'WMSPalletDtl
        Dim bReturn As Boolean
        ' Confirms a single item: it clears the item's pallets, points their locations at them and
        ' stamps the item. Every early exit returns False, because the function value is never
        ' assigned before Exit Function.
        Dim objItem As New WMSInItem
        objItem.SetService(G_objService)
        Dim objRsChk As Recordset
        If objItem.LoadFromDB(lInItemID) = False Then
            strErrorMsg = "没有找到对应的货物!"
            bReturn = False
            Exit Function
        End If

        ' An item with zero or negative quantity cannot be confirmed.
        If objItem.InItemQty <= 0 Then
            strErrorMsg = "货物PCS为0，不可完成！"
            bReturn = False
            Exit Function
        End If

        objRsChk = G_objService.DB_ExecSelectSQL("Select case when sum(PalletInCount) is null then 0 else sum(PalletInCount)  end from WMSPalletDtl,WMSInItem where WMSPalletDtl.InItemID=WMSInItem.InItemID and WMSInItem.InItemID='" & lInItemID & "' ", False)
        ' A pallet sum of 0 passes, so an item with no pallet rows is not blocked here. Otherwise
        ' the sum must match: InItemQty 20 with pallets totalling 15 fails.
        If objItem.InItemQty <> objRsChk.Fields(0).Value And objRsChk.Fields(0).Value <> 0 Then
            strErrorMsg = "货物明细合计PCS与库位合计PCS不一致，不可完成！"
            bReturn = False
            Exit Function
        End If

        Dim objRs As Recordset
        Dim objPallet As New WMSPallet
        Dim objLocation As New MTLocation
        Dim objRsPallet As Recordset


        ' Only an item that has serial rows returns a row here, and its DtlQty sum must equal
        ' InItemQty.
        objRs = G_objService.DB_ExecSelectSQL("Select SUM(DtlQty),WMSInItem.InItemQty  from WMSInItemDtl,WMSInItem Where WMSInItemDtl.InItemID=WMSInItem.InItemID  and WMSInItem.InItemID='" & lInItemID & "'  group by WMSInItemDtl.InItemID,WMSInItem.InItemQty", False)
        While objRs.EOF = False
            If objRs.Fields(0).Value <> objRs.Fields(1).Value Then
                strErrorMsg = "货物明细PCS与条形码个数不一致,请新增条形码"
                bReturn = False
                Exit Function
            End If
            objRs.MoveNext()
        End While

        ' This check comes after the quantity checks, so a confirmed item with a mismatch reports
        ' the mismatch message instead.
        If objItem.ConfirmFlag = 1 Then
            strErrorMsg = "此记录已入库！"
            bReturn = False
            Exit Function
        End If

        '寻找托盘所在的库位
        objRsPallet = G_objService.DB_ExecSelectSQL("select  WMSPallet.PalletID from WMSInItem,WMSPalletDtl,WMSPallet where WMSInItem.InItemID=WMSPalletDtl.InItemID and WMSPalletDtl.PalletID=WMSPallet.PalletID  and WMSInItem.InItemID='" & lInItemID & "'  order by Locationno", False)

        ' Pallets are handled one at a time in location order. A pallet without a location stops
        ' the loop, and pallets handled before it keep their changes.
        While objRsPallet.EOF = False
            objPallet.SetService(G_objService)
            If objPallet.LoadFromDB(CInt(objRsPallet.Fields("PalletID").Value)) Then
                If objPallet.LocationNo = "" Then
                    strErrorMsg = "托盘条码为'" & objPallet.PalletBarCode & "'未上架 "
                    bReturn = False
                    Exit Function
                End If
                ' Only uncleared pallets are stamped, so a pallet shared with another item keeps
                ' its first clear date.
                If objPallet.ClearFlag = 0 Then
                    objPallet.ClearFlag = 1
                    objPallet.ClearDate = Now
                    objPallet.ClearPersonNo = G_objService.LG_GetParaStr(101)
                    If Not objPallet.SaveToDB(-1) Then
                        strErrorMsg = "此单下库位为'" & objPallet.LocationNo & "' " & objPallet.ErrorMessage
                        bReturn = False
                        Exit Function
                    End If
                End If

                objLocation.SetService(G_objService)
                ' A location that does not load is passed over without an error.
                If objLocation.LoadFromDB(objPallet.LocationNo) Then
                    ' The location keeps its previous pallet in PrePalletID before taking this
                    ' one. The location save result is not checked.
                    objLocation.PrePalletID = objLocation.PalletID
                    objLocation.PalletID = CInt(G_objService.SB_MyVal(objRsPallet.Fields("PalletID").Value))
                    objLocation.LCStatus = 1
                    Call objLocation.SaveToDB()
                End If
            End If
            objRsPallet.MoveNext()
        End While

        ' The confirm stamp is written only after every pallet has passed.
        objItem.ConfirmFlag = 1
        objItem.ConfirmDate = Now
        objItem.ConfirmPersonNo = G_objService.LG_GetParaStr(101)
        If objItem.SaveToDB() Then
            bReturn = True
        Else
            strErrorMsg = objItem.ErrorMessage
        End If


Proc_Exit:
        Return bReturn

    End Function
    ''' <summary>
    ''' 生成出库PreOutMain，并返回出库AddID
    ''' </summary>
    ''' <param name="lMyInMainID">入库记录ID</param>
    ''' <param name="lMyOrderBillID">订单单号ID</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function MakeOutPreMain(ByVal lMyInMainID As Integer, ByVal lMyOrderBillID As Integer) As Integer
        ' Creates an outbound pre-order from a completed receipt that has no allocated quantity,
        ' and returns its ID. Load, completion and allocation failures return 0, and a failed
        ' header save returns -1, so callers must treat both values as failure.
        Dim objInMain As New WMSInMain, objInItem As New WMSInItem
        Dim objOutPreItem As WMSOutPreItem
        Dim objOutPreMain As WMSOutPreMain
        objInMain.SetService(G_objService)
        objInItem.SetService(G_objService)
        If Not objInMain.LoadFromDB(lMyInMainID) Then
            strErrorMsg = "装载数据错误！"
            Return 0
        End If
        If objInMain.ConfirmFlag = 0 Then
            strErrorMsg = "入库未完成，不可操作！"
            Return 0
        End If
        Dim strSQL As String
        Dim objRs As Recordset
        strSQL = "SELECT InItemID,InItemQty,InItemAllocateQty FROM WMSInItem WHERE InMainID=" & lMyInMainID
        objRs = New Recordset
        ' A static cursor is needed because the rows are read twice, with MoveFirst in between.
        G_objService.DB_GetRecordSet(objRs, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        While objRs.EOF = False
            ' Any item with allocated quantity blocks the whole receipt.
            If G_objService.SB_MyVal(objRs.Fields("InItemAllocateQty").Value) > 0 Then
                strErrorMsg = "入库下有已配货或已出库货物，不可操作！"
                Return 0
            End If
            objRs.MoveNext()
        End While

        objOutPreMain = New WMSOutPreMain
        objOutPreMain.SetService(G_objService)
        objOutPreItem = New WMSOutPreItem
        objOutPreItem.SetService(G_objService)

        objOutPreMain.OrderBillID = lMyOrderBillID
        objOutPreMain.OutPreMainCode = objInMain.InMainCode
        objOutPreMain.OutPreMainDate = Now
        objOutPreMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        objOutPreMain.MakingDate = Now
        objOutPreMain.OutPreMainDate = Now
        objOutPreMain.VenderContactor = objInMain.VenderContactor
        objOutPreMain.VenderTel = objInMain.VenderTel
        objOutPreMain.VenderFax = objInMain.VenderFax
        objOutPreMain.VenderEmail = objInMain.VenderEmail
        objOutPreMain.CustomerContactor = objInMain.CustomerContactor
        objOutPreMain.CustomerTel = objInMain.CustomerTel
        objOutPreMain.CustomerFax = objInMain.CustomerFax
        objOutPreMain.CustomerEmail = objInMain.CustomerEmail
        objOutPreMain.CustomerCode = objInMain.CustomerCode
        objOutPreMain.WareHouseNo = objInMain.WareHouseNo
        objOutPreMain.OutPreMainType = objInMain.InMainType
        objOutPreMain.OutPreMainNote = objInMain.InMainNote
        objOutPreMain.PreOutCustomerNo = objInMain.InCustomerNo
        objOutPreMain.OutPreContractCode = objInMain.InContractCode
        ' The department comes from the login parameter, not from the receipt.
        objOutPreMain.DepartmentNo = G_objService.LG_GetParaStr(100)
        objOutPreMain.OutPreMainPkgQty = objInMain.InMainPkgQty
        objOutPreMain.TransportCode = objInMain.TransportCode
        objOutPreMain.TruckCompanyName = objInMain.TruckCompanyName
        objOutPreMain.WMSInnerType = objInMain.WMSInnerType

        objRs.MoveFirst()
        If objOutPreMain.SaveToDB() Then
            While (objRs.EOF = False)
                If objInItem.LoadFromDB(CInt(objRs.Fields("InItemID").Value)) Then
                    objOutPreItem.ClearData(False)
                    objOutPreItem.OutPreMainID = objOutPreMain.OutPreMainID
                    objOutPreItem.OutPreItemCargoNo = objInItem.InItemCargoNo
                    ' Material defaults are filled in from the cargo number first, and the copied
                    ' fields below override them.
                    objOutPreItem.MakeDefFromMaterial()
                    objOutPreItem.OutPreItemQty = objInItem.InItemQty
                    objOutPreItem.OutPreItemColor = objInItem.InItemColor
                    objOutPreItem.OutPreItemCode = objInItem.InItemCode
                    objOutPreItem.OutPreItemHSCode = objInItem.InItemHSCode
                    objOutPreItem.OutPreItemStyleNo = objInItem.InItemStyleNo
                    objOutPreItem.OutPreItemCodeNo = objInItem.InItemCodeNo
                    objOutPreItem.OutPreItemMatch1No = objInItem.InItemMatch1No
                    objOutPreItem.OutPreItemMatch2No = objInItem.InItemMatch2No
                    objOutPreItem.OutPreItemMatch3No = objInItem.InItemMatch3No
                    objOutPreItem.OutPreItemMatch4No = objInItem.InItemMatch4No
                    objOutPreItem.OutPreItemMatch5No = objInItem.InItemMatch5No
                    objOutPreItem.OutPreItemMatch6No = objInItem.InItemMatch6No
                    objOutPreItem.OutPreItemMatch7No = objInItem.InItemMatch7No
                    objOutPreItem.OutPreItemCargoName = objInItem.InItemCargoName
                    objOutPreItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage
                    objOutPreItem.OutPreItemLength = objInItem.InItemLength
                    objOutPreItem.OutPreItemHeight = objInItem.InItemHeight
                    objOutPreItem.OutPreItemWidth = objInItem.InItemWidth
                    objOutPreItem.OutPreItemVolumn = objInItem.InItemVolumn
                    objOutPreItem.OutPreItemWeight = objInItem.InItemWeight
                    objOutPreItem.OutPreQtyPerPackage = objInItem.InQtyPerPackage
                    objOutPreItem.OutPreItemPri = objInItem.InItemPri
                    ' Totals are unit value times quantity; for example, price 2.5 × 40 = 100 and
                    ' volume 0.02 × 40 = 0.8.
                    objOutPreItem.OutPreItemAmount = objOutPreItem.OutPreItemPri * objOutPreItem.OutPreItemQty
                    objOutPreItem.OutPreItemTolVol = objOutPreItem.OutPreItemVolumn * objOutPreItem.OutPreItemQty
                    objOutPreItem.OutPreItemTolWt = objOutPreItem.OutPreItemWeight * objOutPreItem.OutPreItemQty
                    ' Item save results are not checked; the pre-order ID is returned either way.
                    objOutPreItem.SaveToDB()
                End If
                objRs.MoveNext()
            End While
            Return objOutPreMain.OutPreMainID
        Else
            strErrorMsg = objOutPreMain.ErrorMessage
            MakeOutPreMain = -1
            Exit Function
        End If


    End Function
    ''' <summary>
    ''' 备份入库时 从格式化检查，防止后面修改导致解析错误
    ''' </summary>
    ''' <param name="lMyInMainID"></param>
    ''' <remarks></remarks>
    Private Sub SubMakeInItemBackup(ByVal lMyInMainID As Integer)
        ' Runs only when system value 21035 is positive. The receipt's old snapshot is deleted
        ' first, so repeated runs leave one copy per item.
        Dim objOutMainInit As New WMSInItemInit
        Dim strSQL As String
        Dim objRs As Recordset
        objOutMainInit.SetService(G_objService)
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(21035)) > 0 Then
            strSQL = "Delete From WMSInItemInit Where InMainID=" & lMyInMainID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            objRs = G_objService.DB_ExecSelectSQL("Select InItemID From WMSInItem Where InMainID=" & lMyInMainID, False)
            While (objRs.EOF = False)
                objOutMainInit.ClearData(False)
                objOutMainInit.CopyFromInItem(CInt(objRs.Fields("InItemID").Value))
                objOutMainInit.SaveToDB()
                objRs.MoveNext()
            End While
        End If
    End Sub
    ''' <summary>
    ''' 计算货物平均价格
    ''' </summary>
    ''' <param name="lMyInMainID"></param>
    ''' <remarks></remarks>
    Private Sub SubCacuAvgPri(ByVal lMyInMainID As Integer)
        Dim objMaterial As New MTMaterial
        Dim strSQL As String
        Dim objRsInItemList As Recordset
        objMaterial.SetService(G_objService)
        ' Cargo numbers are distinct, so each material's average price is recalculated once per
        ' receipt.
        strSQL = "Select Distinct InItemCargoNo from WMSInItem Where InMainID=" & lMyInMainID
        objRsInItemList = G_objService.DB_ExecSelectSQL(strSQL, False)
        While (objRsInItemList.EOF = False)
            objMaterial.MakeCacuAvtPri(0, G_objService.SB_MyTrim(objRsInItemList.Fields("InItemCargoNo").Value))
            objRsInItemList.MoveNext()
        End While
    End Sub
#End Region

#Region "ManLoc"

    ''' <summary>
    ''' Builds pallets for the unshelved remainder of every item on a receipt that is not yet
    ''' completed. Rows sorted by InItemLocation share one pallet per value: the pallet barcode is
    ''' that value, and its location is the LocationNote of the first row in the group. Returns
    ''' False at the first failure; pallets already made stay.
    ''' </summary>
    Public Function MakePalletInItem(ByVal lMyInMainID As Integer) As Boolean
        Dim objMain As New WMSInMain
        objMain.SetService(G_objService)
        Dim objPallet As New WMSPallet
        objPallet.SetService(G_objService)
        Dim objPalletInItemList As Recordset
        If objMain.LoadFromDB(lMyInMainID) = False Then
            strErrorMsg = objMain.ErrorMessage
            Return False
        End If
        If objMain.ConfirmFlag > 0 Then
            strErrorMsg = "已经入库完成，不可操作!"
            Return False
        End If
        Dim strInItemPallet, strSQL As String
        ' This is the starting value for the group-change test. The first row with quantity left
        ' opens a pallet unless its InItemLocation equals this string.
        strInItemPallet = "googlebaidu"
        strSQL = "Select InItemLocation,LocationNote,InItemQty,dbo.Fun_WMSQtyInItemShelve(WMSInItem.InItemID) AS ShelveQty,WMSInItem.InItemID From WMSInItem Where (WMSInItem.InMainID=" & lMyInMainID & ") Order By InItemLocation,LocationNote"
        objPalletInItemList = G_objService.DB_ExecSelectSQL(strSQL, False)
        While (objPalletInItemList.EOF = False)
            ' The remainder is InItemQty minus ShelveQty from the database function; for example,
            ' 10 with 4 shelved puts 6 on the pallet. A row with nothing left is skipped without
            ' closing the current group.
            Dim cQty As Decimal = CDec(G_objService.SB_MyVal(objPalletInItemList.Fields("InItemQty").Value) - G_objService.SB_MyVal(objPalletInItemList.Fields("ShelveQty").Value))
            If cQty > 0 Then
                If Not (strInItemPallet = G_objService.SB_MyTrim(objPalletInItemList.Fields("InItemLocation").Value)) Then
                    strInItemPallet = G_objService.SB_MyTrim(objPalletInItemList.Fields("InItemLocation").Value)
                    objPallet.ClearData(False)
                    objPallet.PalletBarCode = strInItemPallet
                    objPallet.LocationNo = G_objService.SB_MyTrim(objPalletInItemList.Fields("LocationNote").Value)
                    objPallet.MakingDate = Now
                    objPallet.MakingPersonNo = G_objService.LG_GetParaStr(101)
                    objPallet.ChangeDate = Now
                    objPallet.InMainID = lMyInMainID
                    If objPallet.SaveToDB(-1) = False Then
                        strErrorMsg = objPallet.ErrorMessage
                        Return False
                    End If
                End If
                ' Adds the remainder to the current pallet. The pallet ID is the one from the most
                ' recent pallet save above.
                If objPallet.MakePallet(objPallet.PalletID, CInt(G_objService.SB_MyTrim(objPalletInItemList.Fields("InItemID").Value)), "", cQty, 1, "", 0D, "", "", 0, "") = False Then
                    strErrorMsg = objPallet.ErrorMessage
                    Return False
                End If
            End If
            objPalletInItemList.MoveNext()
        End While
        Return True
    End Function

    '从入库道上架 生成入库记录
    Public Function MakeInMainSeperate(ByVal lMyInMainID As Integer) As Integer
        ' Splits the goods not yet on a pallet off into a new receipt and returns the new ID. On
        ' failure it returns -1 with ErrorMessage set. The source must not be completed, and it
        ' must hold both palletised and unpalletised quantity; otherwise nothing is written.
        Dim objInMain As New WMSInMain
        objInMain.SetService(G_objService)
        Dim objInItem As New WMSInItem
        objInItem.SetService(G_objService)
        Dim bHasCountPallet As Boolean, bHasNoCountPallet As Boolean
        Dim objRsInItemList As Recordset
        If objInMain.LoadFromDB(lMyInMainID) = False Then
            strErrorMsg = "装载数据错误！"
            Return -1
        End If

        If objInMain.ConfirmFlag = 1 Then
            strErrorMsg = "入库已完成，不可操作！"
            Return -1
        End If
        Dim strSQL As String
        Dim lNewInMainID, lInItemID As Integer
        ' bHasNoCountPallet turns True when any item still has quantity off pallets.
        ' bHasCountPallet starts True and turns False as soon as any item has palletised quantity,
        ' so True after the loop means nothing at all is palletised.
        bHasNoCountPallet = False '有没上架货物
        bHasCountPallet = True
        strSQL = "Select InItemID,InItemQty,InItemBarCodeQty,dbo.Fun_WMSQtyInItemPallet(WMSInItem.InItemID) AS PalletQty From WMSInItem where InMainID=" & lMyInMainID
        objRsInItemList = New Recordset
        ' A static cursor is needed because the rows are walked again after MoveFirst.
        G_objService.DB_GetRecordSet(objRsInItemList, strSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        While objRsInItemList.EOF = False
            ' An item that carries serial barcodes must have exactly that many pieces on pallets.
            ' For example, 12 barcodes with 10 palletised stops the split.
            If G_objService.SB_MyVal(objRsInItemList.Fields("InItemBarCodeQty").Value) > 0 Then
                If G_objService.SB_MyVal(objRsInItemList.Fields("InItemBarCodeQty").Value) <> G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value) Then
                    strErrorMsg = "序列号条码数量和已装托数量不一致，不可操作!"
                    Return -1
                End If
            End If
            If G_objService.SB_MyVal(objRsInItemList.Fields("InItemQty").Value) - G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value) > 0 Then
                bHasNoCountPallet = True
            End If
            '有已上架货物
            If G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value) > 0 Then
                bHasCountPallet = False
            End If
            objRsInItemList.MoveNext()
        End While
        ' Every item is fully palletised, so there is nothing to split off.
        If bHasNoCountPallet = False Then
            strErrorMsg = "货物都已装托，不可操作!"
            Return -1
        End If
        ' Nothing is palletised, so a split would move the whole receipt.
        If bHasCountPallet = True Then
            strErrorMsg = "货物都未装托，不可操作!"
            Return -1
        End If
        objRsInItemList.MoveFirst()
        ' The loaded source header is saved again with status New, so it goes out as a second
        ' record. lNewInMainID is read back from InMainID after the save.
        objInMain.ObjStatus = SysObjStatusConstants.SysObjStatus_New
        objInMain.MakingDate = Now
        objInMain.MakingPersonNo = G_objService.LG_GetParaStr(101)
        ' Flow number, order and barcode are cleared rather than copied from the source. Dates and
        ' maker are set to now and the current user.
        objInMain.InMainFlowNo = ""
        objInMain.InMainOrder = ""
        objInMain.InMainDate = Now
        objInMain.InBarCode = ""
        If objInMain.SaveToDB(-1) Then
            lNewInMainID = objInMain.InMainID
            objRsInItemList.MoveFirst()
            While objRsInItemList.EOF = False
                If G_objService.SB_MyVal(objRsInItemList.Fields("InItemQty").Value) - G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value) > 0 Then
                    ' Example: InItemQty 100 with PalletQty 60 splits 40 into a new item, which is
                    ' then moved to the new receipt; 60 stays behind. The move happens only when
                    ' MakeInItemSeperate returns a positive ID.
                    lInItemID = objInItem.MakeInItemSeperate(0, CInt(objRsInItemList.Fields("InItemID").Value), CDec(G_objService.SB_MyVal(objRsInItemList.Fields("InItemQty").Value) - G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value)), "", "", "", -1, "1900-01-01", "", "", 0)
                    If lInItemID > 0 Then
                        strSQL = "Update WMSInItem Set InMainID=" & lNewInMainID & " Where InItemID=" & lInItemID
                        G_objService.DB_ExecUpdateSQL(strSQL, False)
                    End If
                End If
                ' An item with nothing palletised had its whole quantity split off above, so the
                ' original row is deleted from the source. For example, InItemQty 30 with
                ' PalletQty 0 leaves 30 on the new receipt and none on the old.
                If G_objService.SB_MyVal(objRsInItemList.Fields("PalletQty").Value) = 0 Then
                    objInItem.Delete(CInt(objRsInItemList.Fields("InItemID").Value))
                End If
                objRsInItemList.MoveNext()
            End While
            ' After the save objInMain carries the new ID, so this rebuilds the new receipt's
            ' totals and the next line rebuilds the source's. Both are needed because quantity
            ' moved between them.
            objInMain.CheckTotal(objInMain.InMainID)
            objInMain.CheckTotal(lMyInMainID)
            Return lNewInMainID
        Else
            strErrorMsg = objInMain.ErrorMessage
            Return -1
        End If
    End Function
    ''' <summary>
    ''' Marks the receipt as printed and logs whether this was the first print. The log entry is
    ''' saved only when the receipt save succeeds.
    ''' </summary>
    Public Function MakePrintFlagLog(ByVal lMyInMainID As Integer) As Boolean
        If lMyInMainID <= 0 Then
            strErrorMsg = "InMaID错误!，不可操作!"
            Return False
        End If
        Dim objInMain As New WMSInMain
        objInMain.SetService(G_objService)
        If Not objInMain.LoadFromDB(lMyInMainID) Then
            strErrorMsg = "装载数据错误！"
            Return False
        End If
        Dim objLog As New AWSysPrevlige.SysAccLog
        objLog.SetService(G_objService)
        objLog.OperateDate = Now
        objLog.OperatePersonNo = G_objService.LG_GetParaStr(101)
        objLog.AccLogType = 0
        objLog.WMSInMainID = lMyInMainID
        ' A flag of 0 or below counts as not yet printed.
        If objInMain.InMainPrtFlag <= 0 Then
            objLog.OperateNote = "打印标志(InMainPrtFlag)：N -> Y"
        Else
            objLog.OperateNote = "打印标志(InMainPrtFlag)：Y -> Y"
        End If
        objInMain.InMainPrtFlag = 1
        objInMain.InMainPrtDate = Now
        objInMain.InMainPrtPerson = G_objService.LG_GetParaStr(101)
        If objInMain.SaveToDB(-1) Then
            objLog.SaveToDB()
        Else
            strErrorMsg = objInMain.ErrorMessage
            Return False
        End If
        Return True
    End Function

#End Region
End Class
