' Keeps one row of the WMSOutPreMain table in memory and loads, copies and deletes that row
' through the database service held in G_objService. Property setters record edits by calling
' ChangeObjStatus, and a subset of them also raise bContentChange. lObjStatus becomes MC_OBJ_LOAD
' after a successful load and goes back to MC_OBJ_NONE after a copy or a delete. LoadFromDB and
' Delete test G_objService.DB_IsConnect, so a service must be in place, for example through
' SetService, before they are called. Delete removes the WMSOutPreItem rows before the header row
' and then unlinks WMSOpOutSale rows, and every failure returns False with text left in
' ErrorMessage.
Imports ADODB
Imports System.Math
Imports CalvoBex
Imports CalvoBex.SysConst
Imports RenveTorBase
Imports RenveTorBase.FinApBillBodyConst
Imports CalvoBex.InnerLogCode

Partial Public Class WMSOutPreMain
    Inherits SysBaseCargo

    ''' <summary>
    ''' Starts at MC_OBJ_NONE. LoadFromDB sets MC_OBJ_LOAD on success, and CopyFromDB and Delete set
    ''' it back to MC_OBJ_NONE. The data setters in this file never assign it directly; they go
    ''' through ChangeObjStatus instead.
    ''' </summary>
    Private lObjStatus As SysObjStatusConstants = SysObjStatusConstants.MC_OBJ_NONE
    ''' <summary>
    ''' Holds the failure text that ErrorMessage returns. The error handlers in LoadFromDB and
    ''' Delete append ErrorToString() to whatever text is already here. The early-return paths
    ''' overwrite it with their own message.
    ''' </summary>
    Private strErrorMsg As String = ""

    ''' <summary>
    ''' Each field from here to strOutCostGrpNo, apart from bContentChange, backs the public
    ''' property named after it without the type prefix (l, str, c or dt). For example,
    ''' cOutPreMainQuantity backs OutPreMainQuantity. lOutPreMainID is the row key that LoadFromDB,
    ''' CopyFromDB and Delete use when they are called without a key.
    ''' </summary>
    Private lOutPreMainID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOutPreMainType As Integer
    Private strOutPreMainCode As String
    Private dtOutPreMainDate As Date
    Private strOutPreMainTime As String
    Private cOutPreMainQuantity As Decimal
    Private lOutPreMainStatus As Integer
    Private strOutPreMainNote As String
    Private strOutPrePersonNo As String
    Private strDepartmentNo As String
    Private lPreCommitFlag As Integer
    Private dtPreCommitDate As Date
    Private strPreCommitPersonNo As String
    Private lPreConfirmFlag As Integer
    Private dtPreConfirmDate As Date
    Private strPreConfirmPersonNo As String
    Private strWareHouseNo As String
    Private strPreBuyerNo As String
    Private strPreOutCustomerNo As String
    Private strFeeObjectNo As String
    Private lOutMainID As Integer
    Private strOutPreMainFlowNo As String
    Private cOutPreMainPkgQty As Decimal
    Private cOutPreMainWT As Decimal
    Private cOutPreMainVol As Decimal
    Private dtOrderOutDate As Date
    Private strPreSendAddr As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private strOutPreContractCode As String
    Private strPreVenderNo As String
    Private strVenderContactor As String
    Private strVenderTel As String
    Private strVenderFax As String
    Private strVenderEmail As String
    Private strCustomerContactor As String
    Private strCustomerTel As String
    Private strCustomerFax As String
    Private strCustomerEmail As String
    Private strBuyAgentNo As String
    Private strBuyAgentContactor As String
    Private strBuyAgentTel As String
    Private strBuyAgentFax As String
    Private strBuyAgentEmail As String
    Private strPreBuyerName As String
    Private strVenderContactorName As String
    Private strBuyAgentName As String
    Private strBuyAgentContactorName As String
    Private strTruckCompanyName As String
    Private strCustomerCode As String
    Private strTransportCode As String
    Private strOutPreMainOrder As String
    Private strOutPreBarCode As String
    Private strInvoiceCode As String
    Private lPickingFlag As Integer
    Private dtPickingDate As Date
    Private strPickingPerson As String
    Private lWMSInnerType As Integer
    Private cOutPreMainFeeWT As Decimal
    Private lOutPreMainPalletCount As Integer
    Private strOutFeeGrpNo As String
    ''' <summary>
    ''' Within this file, only twelve setters set this to True: OutPreMainCode, OutPreMainDate,
    ''' OutPreMainQuantity, WareHouseNo, PreBuyerNo, PreOutCustomerNo, FeeObjectNo,
    ''' OutPreMainFlowNo, BuyAgentNo, PreBuyerName, CustomerCode and TransportCode. Edits to
    ''' weights, contacts, picking data and the other fields call ChangeObjStatus without touching
    ''' it, so it flags a narrower kind of change than the status does.
    ''' </summary>
    Private bContentChange As Boolean = False
    Private lBillCount As Integer
    Private lMaxBillCount As Integer
    Private lSelectBillStatus As Integer
    Private lOutFeePayType As Integer
    Private lOutPreMainCarType As Integer
    Private strOutPreMainCarNum As String
    Private strOutPreMainDriverName As String
    Private strOutPreMainDriverTel As String
    Private strOutCostGrpNo As String
    ''' <summary>
    ''' The constructor runs SetDefaultNew before any property is read. It does not attach a
    ''' database service; SetService is the member in this file that does that.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Accepts the service only when it reports a live connection. With a disconnected service it
    ''' returns False and leaves the previous G_objService unchanged, so a failed call does not drop
    ''' a connection that already works.
    ''' </summary>
    Public Function SetService(ByVal objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter writes the new status directly and, unlike the data setters, does not call
    ''' ChangeObjStatus. The inequality test only skips an assignment of the same value.
    ''' </summary>
    Public Property ObjStatus() As SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal vNewValue As SysObjStatusConstants)
            If lObjStatus <> vNewValue Then
                lObjStatus = vNewValue
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read-only view of strErrorMsg. Check it after LoadFromDB or Delete returns False.
    ''' </summary>
    Public ReadOnly Property [ErrorMessage]() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' The OutPreMainID and OrderBillID setters assign unconditionally and do not call
    ''' ChangeObjStatus, so a key change is not recorded as an edit. Setting OutPreMainID and then
    ''' calling LoadFromDB() with no argument loads that row.
    ''' </summary>
    Public Property OutPreMainID() As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(ByVal vNewValue As Integer)
            lOutPreMainID = vNewValue
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal vNewValue As Integer)
            lOrderBillID = vNewValue
        End Set
    End Property
    ''' <summary>
    ''' From here on, each setter compares the incoming value with the stored one and calls
    ''' ChangeObjStatus only when they differ, so assigning the same value twice records one change.
    ''' For strings, VB's &lt;&gt; treats Nothing and "" as equal. Setting "" on a field that still
    ''' holds Nothing is therefore not a change.
    ''' </summary>
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal vNewValue As Integer)
            If lHBillID <> vNewValue Then
                lHBillID = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainType() As Integer
        Get
            OutPreMainType = lOutPreMainType
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutPreMainType <> vNewValue Then
                lOutPreMainType = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' OutPreMainCode is the first setter that also raises bContentChange. Both flags move together
    ''' here, and re-assigning an equal code leaves both untouched.
    ''' </summary>
    Public Property OutPreMainCode() As String
        Get
            OutPreMainCode = strOutPreMainCode
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainCode <> vNewValue Then
                strOutPreMainCode = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates compare exactly, time part included. A Date left at its type default holds
    ''' Date.MinValue, so assigning any real date to it counts as a change and raises
    ''' bContentChange.
    ''' </summary>
    Public Property OutPreMainDate() As Date
        Get
            OutPreMainDate = dtOutPreMainDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtOutPreMainDate <> vNewValue Then
                dtOutPreMainDate = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OutPreMainTime() As String
        Get
            OutPreMainTime = strOutPreMainTime
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainTime <> vNewValue Then
                strOutPreMainTime = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Decimal equality ignores scale, so changing 10 to 10.00 is no change. Changing 10 to 10.0001
    ''' is a change and raises both flags.
    ''' </summary>
    Public Property OutPreMainQuantity() As Decimal
        Get
            OutPreMainQuantity = cOutPreMainQuantity
        End Get
        Set(ByVal vNewValue As Decimal)
            If cOutPreMainQuantity <> vNewValue Then
                cOutPreMainQuantity = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OutPreMainStatus() As Integer
        Get
            OutPreMainStatus = lOutPreMainStatus
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutPreMainStatus <> vNewValue Then
                lOutPreMainStatus = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainNote() As String
        Get
            OutPreMainNote = strOutPreMainNote
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainNote <> vNewValue Then
                strOutPreMainNote = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPrePersonNo() As String
        Get
            OutPrePersonNo = strOutPrePersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strOutPrePersonNo <> vNewValue Then
                strOutPrePersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal vNewValue As String)
            If strDepartmentNo <> vNewValue Then
                strDepartmentNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The commit fields (flag, date and person) are three separate setters, and so are the confirm
    ''' fields below. Setting a flag does not fill in its date or person, so callers must set all
    ''' three themselves.
    ''' </summary>
    Public Property PreCommitFlag() As Integer
        Get
            PreCommitFlag = lPreCommitFlag
        End Get
        Set(ByVal vNewValue As Integer)
            If lPreCommitFlag <> vNewValue Then
                lPreCommitFlag = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreCommitDate() As Date
        Get
            PreCommitDate = dtPreCommitDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtPreCommitDate <> vNewValue Then
                dtPreCommitDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreCommitPersonNo() As String
        Get
            PreCommitPersonNo = strPreCommitPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strPreCommitPersonNo <> vNewValue Then
                strPreCommitPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreConfirmFlag() As Integer
        Get
            PreConfirmFlag = lPreConfirmFlag
        End Get
        Set(ByVal vNewValue As Integer)
            If lPreConfirmFlag <> vNewValue Then
                lPreConfirmFlag = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreConfirmDate() As Date
        Get
            PreConfirmDate = dtPreConfirmDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtPreConfirmDate <> vNewValue Then
                dtPreConfirmDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreConfirmPersonNo() As String
        Get
            PreConfirmPersonNo = strPreConfirmPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strPreConfirmPersonNo <> vNewValue Then
                strPreConfirmPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The warehouse, buyer, customer and fee-object number setters raise bContentChange as well as
    ''' calling ChangeObjStatus.
    ''' </summary>
    Public Property WareHouseNo() As String
        Get
            WareHouseNo = strWareHouseNo
        End Get
        Set(ByVal vNewValue As String)
            If strWareHouseNo <> vNewValue Then
                strWareHouseNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property PreBuyerNo() As String
        Get
            PreBuyerNo = strPreBuyerNo
        End Get
        Set(ByVal vNewValue As String)
            If strPreBuyerNo <> vNewValue Then
                strPreBuyerNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property PreOutCustomerNo() As String
        Get
            PreOutCustomerNo = strPreOutCustomerNo
        End Get
        Set(ByVal vNewValue As String)
            If strPreOutCustomerNo <> vNewValue Then
                strPreOutCustomerNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal vNewValue As String)
            If strFeeObjectNo <> vNewValue Then
                strFeeObjectNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' OutMainID goes through the compare-then-mark rule like the data fields. OutPreMainID and
    ''' OrderBillID do not.
    ''' </summary>
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutMainID <> vNewValue Then
                lOutMainID = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainFlowNo() As String
        Get
            OutPreMainFlowNo = strOutPreMainFlowNo
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainFlowNo <> vNewValue Then
                strOutPreMainFlowNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' The package quantity, weight and volume setters mark only the status. Unlike
    ''' OutPreMainQuantity, they leave bContentChange alone.
    ''' </summary>
    Public Property OutPreMainPkgQty() As Decimal
        Get
            OutPreMainPkgQty = cOutPreMainPkgQty
        End Get
        Set(ByVal vNewValue As Decimal)
            If cOutPreMainPkgQty <> vNewValue Then
                cOutPreMainPkgQty = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainWT() As Decimal
        Get
            OutPreMainWT = cOutPreMainWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cOutPreMainWT <> vNewValue Then
                cOutPreMainWT = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainVol() As Decimal
        Get
            OutPreMainVol = cOutPreMainVol
        End Get
        Set(ByVal vNewValue As Decimal)
            If cOutPreMainVol <> vNewValue Then
                cOutPreMainVol = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderOutDate() As Date
        Get
            OrderOutDate = dtOrderOutDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtOrderOutDate <> vNewValue Then
                dtOrderOutDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreSendAddr() As String
        Get
            PreSendAddr = strPreSendAddr
        End Get
        Set(ByVal vNewValue As String)
            If strPreSendAddr <> vNewValue Then
                strPreSendAddr = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingDate() As Date
        Get
            MakingDate = dtMakingDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtMakingDate <> vNewValue Then
                dtMakingDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MakingPersonNo() As String
        Get
            MakingPersonNo = strMakingPersonNo
        End Get
        Set(ByVal vNewValue As String)
            If strMakingPersonNo <> vNewValue Then
                strMakingPersonNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreContractCode() As String
        Get
            OutPreContractCode = strOutPreContractCode
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreContractCode <> vNewValue Then
                strOutPreContractCode = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PreVenderNo() As String
        Get
            PreVenderNo = strPreVenderNo
        End Get
        Set(ByVal vNewValue As String)
            If strPreVenderNo <> vNewValue Then
                strPreVenderNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The vendor contact, phone, fax and e-mail setters below mark only the status; none of them
    ''' sets bContentChange.
    ''' </summary>
    Public Property VenderContactor() As String
        Get
            VenderContactor = strVenderContactor
        End Get
        Set(ByVal vNewValue As String)
            If strVenderContactor <> vNewValue Then
                strVenderContactor = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderTel() As String
        Get
            VenderTel = strVenderTel
        End Get
        Set(ByVal vNewValue As String)
            If strVenderTel <> vNewValue Then
                strVenderTel = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderFax() As String
        Get
            VenderFax = strVenderFax
        End Get
        Set(ByVal vNewValue As String)
            If strVenderFax <> vNewValue Then
                strVenderFax = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VenderEmail() As String
        Get
            VenderEmail = strVenderEmail
        End Get
        Set(ByVal vNewValue As String)
            If strVenderEmail <> vNewValue Then
                strVenderEmail = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerContactor() As String
        Get
            CustomerContactor = strCustomerContactor
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerContactor <> vNewValue Then
                strCustomerContactor = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerTel() As String
        Get
            CustomerTel = strCustomerTel
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerTel <> vNewValue Then
                strCustomerTel = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerFax() As String
        Get
            CustomerFax = strCustomerFax
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerFax <> vNewValue Then
                strCustomerFax = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerEmail() As String
        Get
            CustomerEmail = strCustomerEmail
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerEmail <> vNewValue Then
                strCustomerEmail = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Of the buy-agent setters, only BuyAgentNo raises bContentChange. The agent's contact, phone,
    ''' fax, e-mail and name setters mark only the status.
    ''' </summary>
    Public Property BuyAgentNo() As String
        Get
            BuyAgentNo = strBuyAgentNo
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentNo <> vNewValue Then
                strBuyAgentNo = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property BuyAgentContactor() As String
        Get
            BuyAgentContactor = strBuyAgentContactor
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentContactor <> vNewValue Then
                strBuyAgentContactor = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentTel() As String
        Get
            BuyAgentTel = strBuyAgentTel
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentTel <> vNewValue Then
                strBuyAgentTel = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentFax() As String
        Get
            BuyAgentFax = strBuyAgentFax
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentFax <> vNewValue Then
                strBuyAgentFax = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentEmail() As String
        Get
            BuyAgentEmail = strBuyAgentEmail
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentEmail <> vNewValue Then
                strBuyAgentEmail = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' PreBuyerName raises bContentChange, as PreBuyerNo does. The contactor-name and agent-name
    ''' setters after it do not.
    ''' </summary>
    Public Property PreBuyerName() As String
        Get
            PreBuyerName = strPreBuyerName
        End Get
        Set(ByVal vNewValue As String)
            If strPreBuyerName <> vNewValue Then
                strPreBuyerName = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property VenderContactorName() As String
        Get
            VenderContactorName = strVenderContactorName
        End Get
        Set(ByVal vNewValue As String)
            If strVenderContactorName <> vNewValue Then
                strVenderContactorName = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentName() As String
        Get
            BuyAgentName = strBuyAgentName
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentName <> vNewValue Then
                strBuyAgentName = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BuyAgentContactorName() As String
        Get
            BuyAgentContactorName = strBuyAgentContactorName
        End Get
        Set(ByVal vNewValue As String)
            If strBuyAgentContactorName <> vNewValue Then
                strBuyAgentContactorName = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckCompanyName() As String
        Get
            TruckCompanyName = strTruckCompanyName
        End Get
        Set(ByVal vNewValue As String)
            If strTruckCompanyName <> vNewValue Then
                strTruckCompanyName = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CustomerCode and TransportCode both raise bContentChange. The order, barcode and invoice
    ''' code setters that follow mark only the status.
    ''' </summary>
    Public Property CustomerCode() As String
        Get
            CustomerCode = strCustomerCode
        End Get
        Set(ByVal vNewValue As String)
            If strCustomerCode <> vNewValue Then
                strCustomerCode = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property TransportCode() As String
        Get
            TransportCode = strTransportCode
        End Get
        Set(ByVal vNewValue As String)
            If strTransportCode <> vNewValue Then
                strTransportCode = vNewValue
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OutPreMainOrder() As String
        Get
            OutPreMainOrder = strOutPreMainOrder
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainOrder <> vNewValue Then
                strOutPreMainOrder = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreBarCode() As String
        Get
            OutPreBarCode = strOutPreBarCode
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreBarCode <> vNewValue Then
                strOutPreBarCode = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceCode() As String
        Get
            InvoiceCode = strInvoiceCode
        End Get
        Set(ByVal vNewValue As String)
            If strInvoiceCode <> vNewValue Then
                strInvoiceCode = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The picking flag, date and person are separate setters; none of them fills in the others.
    ''' </summary>
    Public Property PickingFlag() As Integer
        Get
            PickingFlag = lPickingFlag
        End Get
        Set(ByVal vNewValue As Integer)
            If lPickingFlag <> vNewValue Then
                lPickingFlag = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PickingDate() As Date
        Get
            PickingDate = dtPickingDate
        End Get
        Set(ByVal vNewValue As Date)
            If dtPickingDate <> vNewValue Then
                dtPickingDate = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PickingPerson() As String
        Get
            PickingPerson = strPickingPerson
        End Get
        Set(ByVal vNewValue As String)
            If strPickingPerson <> vNewValue Then
                strPickingPerson = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WMSInnerType() As Integer
        Get
            WMSInnerType = lWMSInnerType
        End Get
        Set(ByVal vNewValue As Integer)
            If lWMSInnerType <> vNewValue Then
                lWMSInnerType = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainFeeWT() As Decimal
        Get
            OutPreMainFeeWT = cOutPreMainFeeWT
        End Get
        Set(ByVal vNewValue As Decimal)
            If cOutPreMainFeeWT <> vNewValue Then
                cOutPreMainFeeWT = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainPalletCount() As Integer
        Get
            OutPreMainPalletCount = lOutPreMainPalletCount
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutPreMainPalletCount <> vNewValue Then
                lOutPreMainPalletCount = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutFeeGrpNo() As String
        Get
            OutFeeGrpNo = strOutFeeGrpNo
        End Get
        Set(ByVal vNewValue As String)
            If strOutFeeGrpNo <> vNewValue Then
                strOutFeeGrpNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' BillCount, MaxBillCount and SelectBillStatus are plain tracked integers. Nothing in this
    ''' file relates them to each other, so no limit between BillCount and MaxBillCount is enforced
    ''' here.
    ''' </summary>
    Public Property BillCount() As Integer
        Get
            BillCount = lBillCount
        End Get
        Set(ByVal vNewValue As Integer)
            If lBillCount <> vNewValue Then
                lBillCount = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property MaxBillCount() As Integer
        Get
            MaxBillCount = lMaxBillCount
        End Get
        Set(ByVal vNewValue As Integer)
            If lMaxBillCount <> vNewValue Then
                lMaxBillCount = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property SelectBillStatus() As Integer
        Get
            SelectBillStatus = lSelectBillStatus
        End Get
        Set(ByVal vNewValue As Integer)
            If lSelectBillStatus <> vNewValue Then
                lSelectBillStatus = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutFeePayType() As Integer
        Get
            OutFeePayType = lOutFeePayType
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutFeePayType <> vNewValue Then
                lOutFeePayType = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainCarType() As Integer
        Get
            OutPreMainCarType = lOutPreMainCarType
        End Get
        Set(ByVal vNewValue As Integer)
            If lOutPreMainCarType <> vNewValue Then
                lOutPreMainCarType = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainCarNum() As String
        Get
            OutPreMainCarNum = strOutPreMainCarNum
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainCarNum <> vNewValue Then
                strOutPreMainCarNum = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainDriverName() As String
        Get
            OutPreMainDriverName = strOutPreMainDriverName
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainDriverName <> vNewValue Then
                strOutPreMainDriverName = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OutPreMainDriverTel() As String
        Get
            OutPreMainDriverTel = strOutPreMainDriverTel
        End Get
        Set(ByVal vNewValue As String)
            If strOutPreMainDriverTel <> vNewValue Then
                strOutPreMainDriverTel = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutCostGrpNo() As String
        Get
            OutCostGrpNo = strOutCostGrpNo
        End Get
        Set(ByVal vNewValue As String)
            If strOutCostGrpNo <> vNewValue Then
                strOutCostGrpNo = vNewValue
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads row lKey into this object through LoadDataFromDB. If lKey is omitted or negative, it
    ''' falls back to lOutPreMainID. If that is also negative, it returns False at once without
    ''' touching the fields or the message. Zero is not rejected here, unlike in Delete. On success
    ''' the key is stored and the status becomes MC_OBJ_LOAD. On any failure ClearData(False) runs
    ''' and the error text is appended.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHand
        LoadFromDB = False

        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        If lKey < 0 Then
            Return False
        End If

        LoadFromDB = False
        ' A missing connection goes through the handler too, so ClearData(False) runs in that case
        ' as well. For example, LoadFromDB(25) without a connection returns False, and
        ' ErrorMessage begins with the no-connection text.
        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' The key is stored only after LoadDataFromDB succeeds, so a failed read of a new
                ' key is not recorded as this object's key by this step.
                lOutPreMainID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHand
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' Reached only on success. This is the one place in this file that sets MC_OBJ_LOAD, which
        ' CopyFromDB checks to decide whether it can skip a second read.
        lObjStatus = SysObjStatusConstants.MC_OBJ_LOAD
        Exit Function
' Both runtime errors (through On Error) and the explicit GoTo jumps above land here. In either
' case ClearData(False) runs and the function returns False.
ErrorHand:
        ClearData(False)
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function

    ''' <summary>
    ''' Fills this object from row lKey and then detaches it from that row: the field values stay,
    ''' but lOutPreMainID becomes -1 and the status becomes MC_OBJ_NONE. For example, after
    ''' CopyFromDB(25), a later LoadFromDB() or Delete() with no argument finds key -1 and fails, so
    ''' the copy cannot act on row 25 through its own key.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        ' If both lKey and the stored key are negative, it returns False without setting
        ' ErrorMessage.
        If lKey < 0 Then Return False

        ' When this object already holds key lKey as a freshly loaded record, it reuses the
        ' in-memory values and does not query the database again; only the key drops to -1 and
        ' the status to MC_OBJ_NONE. For example, CopyFromDB(25) on an object loaded from row 25
        ' returns True without a read.
        If lKey = lOutPreMainID And Me.lObjStatus = SysObjStatusConstants.MC_OBJ_LOAD Then
            lOutPreMainID = -1
            lObjStatus = SysObjStatusConstants.MC_OBJ_NONE
            Return True
        End If
        ' A real read happens when the object holds a different key or its status is not
        ' MC_OBJ_LOAD. If that read fails, ErrorMessage carries LoadFromDB's text and
        ' ClearData(False) has already run.
        If LoadFromDB(lKey) Then
            lOutPreMainID = -1

            lObjStatus = SysObjStatusConstants.MC_OBJ_NONE
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Deletes row lKey together with its WMSOutPreItem rows. A negative or missing key falls back
    ''' to lOutPreMainID, and once connected a key of 0 is refused too. The row is reloaded first,
    ''' so the object's fields are replaced by the stored row. SubCheckDelete(lKey) must return True
    ''' before anything is removed.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHand
        Dim strSql As String
        Dim rsData As Recordset
        Dim objDetail As WMSOutPreItem

        If lKey < 0 Then
            lKey = lOutPreMainID
        End If

        ' Unlike LoadFromDB, a missing key sets ErrorMessage here, so callers can see why nothing
        ' was deleted.
        If lKey < 0 Then
            strErrorMsg = "请输入编号!"
            Delete = False
            Exit Function
        End If

        Delete = False
        If G_objService.DB_IsConnect Then
            ' Zero passes the negative check above but is refused here. The message is set
            ' directly and no ErrorToString text is added.
            If lKey <= 0 Then
                strErrorMsg = "lOutPreMainID错误!"
                Return False
            End If

            ' The reload overwrites any unsaved edits in the object with the stored row. If it
            ' fails, the message set here replaces the one from LoadFromDB.
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "lOutPreMainID装载数据错误!"
                Return False
            End If

            ' If SubCheckDelete refuses, Delete returns False with whatever message that check
            ' left, and nothing has been removed yet.
            If SubCheckDelete(lKey) = False Then
                Return False
            End If


            ' One WMSOutPreItem instance, bound to the same service, is reused to delete every
            ' item row of this header.
            objDetail = New WMSOutPreItem
            objDetail.SetService(G_objService)

            ' Items are removed one at a time through WMSOutPreItem.Delete, so each item's own
            ' delete logic runs. The header is deleted only after every item delete has returned
            ' True.
            rsData = G_objService.DB_ExecSelectSQL("Select OutPreItemID from WMSOutPreItem Where (WMSOutPreItem.OutPreMainID=" & lKey & ")", False)
            Do While rsData.EOF = False
                ' At the first item that fails, the recordset is closed and control jumps to the
                ' handler. The header row stays, and this method does not put back the items it
                ' deleted earlier in the loop.
                If objDetail.Delete(CInt(rsData.Fields("OutPreItemID").Value)) = False Then
                    rsData.Close()
                    strErrorMsg = "删除明细数据错误!"
                    GoTo ErrorHand
                End If
                rsData.MoveNext()
            Loop
            rsData.Close()

            strSql = "Delete From WMSOutPreMain Where OutPreMainID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' Sale rows that pointed at this header are unlinked by setting their OutPreMainID
                ' to -1. The result of this update is not checked, so Delete still returns True if
                ' it fails.
                strSql = "Update WMSOpOutSale Set OutPreMainID=-1 Where OutPreMainID=" & lKey
                G_objService.DB_ExecUpdateSQL(strSql, False)

                ' These follow-up calls run only after the header delete succeeds, and they
                ' receive the deleted key. Their outcomes do not change the return value.
                SubMakeB2CDelete(lKey)
                SubMakeLogDelete()

                lObjStatus = SysObjStatusConstants.MC_OBJ_NONE
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHand
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHand
        End If

        ' ClearData(False) runs only on the success path. The error path below leaves the reloaded
        ' fields as they are.
        ClearData(False)
        Exit Function
' Runtime errors and the explicit jumps for item, header and connection failures all land here.
' The message keeps its existing text and has the runtime error text appended.
ErrorHand:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

End Class
