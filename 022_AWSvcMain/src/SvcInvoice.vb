' Maps one SvcInvoice row onto an object whose fields track whether they still match the stored
' row, and runs the invoice operations that also touch linked fee, account and order rows.
' SetService must first hand over a connected service. LoadFromDB or CopyFromDB then fill the
' fields, property setters move a loaded object to ObjChanged, and SaveToDB picks insert, update
' or nothing from that status. CheckAccountTotalFee recomputes the stored totals from the
' SvcInvoiceFee rows, CombineFee rewrites those rows, and ConvertCurrencyType rescales amounts in
' place. OverAccount works differently: a fresh NewObj object only carries codes and notes, which
' are stamped onto another invoice by ID together with a flag, and OverInvoAcc then passes the
' operation on to the linked SvcAccount rows.
Imports ADODB
''' <summary>
''' 帐单对象
''' </summary>
Public Class SvcInvoice
    Inherits CalvoBex.SysBaseCargo
#Region " Class Modular Variant define "
    ''' <summary>
    ''' Tracks whether the fields match a stored row. SaveToDB inserts for NewObj, updates for
    ''' ObjChanged, does nothing for ObjLoaded and fails for any other value. It is changed by
    ''' ChangeObjStatus, the ObjStatus setter and the load, copy, save, delete and clear paths.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error text read by callers through ErrorMessage. Plain assignments replace it, but the L0
    ''' and L1 handlers and OverInvoAcc append to it. Nothing in this class resets it to empty, so
    ''' after one failure a later message can follow older text.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the SvcInvoice row. It is -1 after ClearData or CopyFromDB, which marks an object
    ''' with no row. LoadFromDB and the insert branch of SaveToDB set it, and GetUpdateSQL,
    ''' DeleteOthers and the fee methods use it as their Where key.
    ''' </summary>
    Private lInvoiceID As Int32
    Private lOrderBillID As Int32
    Private lHBillID As Int32
    ''' <summary>
    ''' This ID and the port, sea and vessel-voyage IDs below point to order rows. DeleteOthers
    ''' removes each of those rows together with the invoice, but only when its ID is above zero.
    ''' ClearData sets all four to -1, so an unlinked invoice deletes nothing there.
    ''' </summary>
    Private lOrderQuantityID As Int32
    Private lOrderPortID As Int32
    Private lOrderSeaID As Int32
    Private lOrderVslvoyageID As Int32
    Private strAccountCode As String
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private strSubAccountCode As String
    Private strAccountObjectNo As String
    Private strTitleObjectNo As String
    Private strObjectName As String
    ''' <summary>
    ''' Net fee total. CheckAccountTotalFee rewrites it from the fee rows, and ConvertCurrencyType
    ''' multiplies it by the rate. OverAccount with OverFlag value 1 copies the stored column into
    ''' OverFeeAmount.
    ''' </summary>
    Private cTotalFeeAmount As Decimal
    Private lAccountType As Int32
    Private lCurrencyType As Int32
    ''' <summary>
    ''' Set by CheckAccountTotalFee to Debit or Credit from the sign of the fee balance; the cases
    ''' are traced in that method.
    ''' </summary>
    Private lCreditDebitType As Int32
    Private lAccBillPayType As Int32
    Private lAccountPayType As Int32
    Private lStatusInvoiceType As Int32
    Private strInvoiceNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' This flag and the CheckFlag, ReceiveFlag and OverFlag fields are stamped by OverAccount.
    ''' Delete refuses while any of them is nonzero, and CheckAccountTotalFee auto-deletes only when
    ''' all four are zero.
    ''' </summary>
    Private lPrintFlag As Int32
    Private dtPrintDate As Date
    Private strPrintPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strInvoHBLCode As String
    Private lCheckFlag As Int32
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lReceiveFlag As Int32
    Private dtReceiveDate As Date
    Private strReceivePersonNo As String
    Private lOverFlag As Int32
    Private dtOverDate As Date
    Private strOverPersonNo As String
    ''' <summary>
    ''' Has two roles. When loaded from the row, it is the amount already settled. On a NewObj
    ''' object passed through OverAccount with a partial OverFlag value, it is the extra amount to
    ''' add, which CheckAccOverPart must accept first.
    ''' </summary>
    Private cOverFeeAmount As Decimal
    Private lInvoiceType As Int32
    Private strCancelNote As String
    Private lTransFlag As Int32
    Private dtTransDate As Date
    Private strCustomerCode As String
    Private strSalesNo As String
    ''' <summary>
    ''' Overwritten by CheckExchRate on every insert or update. It is forced to 1 when CurrencyType
    ''' is 0, and looked up again for any other currency when it is 0 or exactly 1.
    ''' </summary>
    Private cUSDExchangeRate As Decimal
    Private strDRCode As String
    Private strBLCode As String
    Private strVessleName As String
    Private strVoyage As String
    Private dtShippingDate As Date
    Private strConNote As String
    Private strCargoNameC As String
    Private strLoadingPortName As String
    Private strDeliveryPortName As String
    Private cQtyCount As Decimal
    Private cWTCount As Decimal
    Private cVolCount As Decimal
    Private strPackage As String
    Private cTotalTaxAmount As Decimal
    ''' <summary>
    ''' ClearData starts it at 1000. SaveToDB passes it through CheckTaxRate before every save path,
    ''' so the value in memory may differ from what a caller assigned.
    ''' </summary>
    Private cTaxRate As Decimal
    Private strVATNote As String
    Private strSectionNo As String
    Private strPrintFeeName As String

    ''' <summary>
    ''' Runs ClearData, so a new object starts as NewObj with InvoiceID -1 and TaxRate 1000.
    ''' SetService still has to be called before any database method.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Keeps the service only if it reports a live connection; on False, any service stored earlier
    ''' stays in place. Every database path in this class calls G_objService.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect() = True Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' The setter stores any value directly, without going through ChangeObjStatus. A caller can
    ''' force ObjChanged to make SaveToDB issue an update, or ObjLoaded to make it skip the save.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            Return lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one leaves lObjStatus alone, so changing the ID of a loaded
    ''' object does not count as a change. Yet a later update targets the new ID through
    ''' GetUpdateSQL's Where clause.
    ''' </summary>
    Public Property InvoiceID() As Int32
        Get
            Return lInvoiceID
        End Get
        Set(ByVal Value As Int32)
            lInvoiceID = Value
        End Set
    End Property
    ''' <summary>
    ''' Every setter from here on follows one pattern. Assigning an equal value does nothing; a
    ''' different value calls ChangeObjStatus, which moves ObjLoaded to ObjChanged and leaves NewObj
    ''' as it is, so the row is still inserted. OrderBillID is also the key that Delete and
    ''' OverAccount pass to LG_WriteToLog.
    ''' </summary>
    Public Property OrderBillID() As Int32
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Int32)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Int32
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Int32)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderQuantityID() As Int32
        Get
            Return lOrderQuantityID
        End Get
        Set(ByVal Value As Int32)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderPortID() As Int32
        Get
            Return lOrderPortID
        End Get
        Set(ByVal Value As Int32)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderSeaID() As Int32
        Get
            Return lOrderSeaID
        End Get
        Set(ByVal Value As Int32)
            If lOrderSeaID <> Value Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderVslvoyageID() As Int32
        Get
            Return lOrderVslvoyageID
        End Get
        Set(ByVal Value As Int32)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' If still empty when a new object is saved, SetFlowNo fills it from FL_GenerateFlowNo before
    ''' the insert SQL is built. A code set by the caller is kept.
    ''' </summary>
    Public Property AccountCode() As String
        Get
            Return strAccountCode
        End Get
        Set(ByVal Value As String)
            If strAccountCode <> Value Then
                strAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' After every successful insert or update, a nonempty code is copied to the SvcAccount rows
    ''' whose InvoID is this invoice. An empty code is one of the conditions for the automatic
    ''' delete in CheckAccountTotalFee.
    ''' </summary>
    Public Property InvoiceCode() As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CallCode() As String
        Get
            Return strCallCode
        End Get
        Set(ByVal Value As String)
            If strCallCode <> Value Then
                strCallCode = Value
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
    Public Property SubAccountCode() As String
        Get
            Return strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountObjectNo() As String
        Get
            Return strAccountObjectNo
        End Get
        Set(ByVal Value As String)
            If strAccountObjectNo <> Value Then
                strAccountObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TitleObjectNo() As String
        Get
            Return strTitleObjectNo
        End Get
        Set(ByVal Value As String)
            If strTitleObjectNo <> Value Then
                strTitleObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ObjectName() As String
        Get
            Return strObjectName
        End Get
        Set(ByVal Value As String)
            If strObjectName <> Value Then
                strObjectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TotalFeeAmount() As Decimal
        Get
            Return cTotalFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalFeeAmount <> Value Then
                cTotalFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountType() As Int32
        Get
            Return lAccountType
        End Get
        Set(ByVal Value As Int32)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A value of 0 makes CheckExchRate set the exchange rate to 1. ConvertCurrencyType refuses to
    ''' run unless this value equals its source type.
    ''' </summary>
    Public Property CurrencyType() As Int32
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Int32)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreditDebitType() As Int32
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Int32)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccBillPayType() As Int32
        Get
            Return lAccBillPayType
        End Get
        Set(ByVal Value As Int32)
            If lAccBillPayType <> Value Then
                lAccBillPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountPayType() As Int32
        Get
            Return lAccountPayType
        End Get
        Set(ByVal Value As Int32)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property StatusInvoiceType() As Int32
        Get
            Return lStatusInvoiceType
        End Get
        Set(ByVal Value As Int32)
            If lStatusInvoiceType <> Value Then
                lStatusInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceNote() As String
        Get
            Return strInvoiceNote
        End Get
        Set(ByVal Value As String)
            If strInvoiceNote <> Value Then
                strInvoiceNote = Value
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
    ''' <summary>
    ''' The setter marks the object changed, but GetInsertSQL and GetUpdateSQL ignore this field and
    ''' LatestPersonNo. They write SB_GetTimeNow() and parameter 101 instead, so values set through
    ''' these two properties never reach the row.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LatestPersonNo() As String
        Get
            Return strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintFlag() As Int32
        Get
            Return lPrintFlag
        End Get
        Set(ByVal Value As Int32)
            If lPrintFlag <> Value Then
                lPrintFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintDate() As Date
        Get
            Return dtPrintDate
        End Get
        Set(ByVal Value As Date)
            If dtPrintDate <> Value Then
                dtPrintDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintPersonNo() As String
        Get
            Return strPrintPersonNo
        End Get
        Set(ByVal Value As String)
            If strPrintPersonNo <> Value Then
                strPrintPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Left empty on a new object, it is filled from parameter 106 just before the insert. Updates
    ''' write it as it stands, including empty.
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
    Public Property InvoHBLCode() As String
        Get
            Return strInvoHBLCode
        End Get
        Set(ByVal Value As String)
            If strInvoHBLCode <> Value Then
                strInvoHBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Int32
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Int32)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            Return dtCheckDate
        End Get
        Set(ByVal Value As Date)
            If dtCheckDate <> Value Then
                dtCheckDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckPersonNo() As String
        Get
            Return strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReceiveFlag() As Int32
        Get
            Return lReceiveFlag
        End Get
        Set(ByVal Value As Int32)
            If lReceiveFlag <> Value Then
                lReceiveFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReceiveDate() As Date
        Get
            Return dtReceiveDate
        End Get
        Set(ByVal Value As Date)
            If dtReceiveDate <> Value Then
                dtReceiveDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReceivePersonNo() As String
        Get
            Return strReceivePersonNo
        End Get
        Set(ByVal Value As String)
            If strReceivePersonNo <> Value Then
                strReceivePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Int32
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Int32)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            Return dtOverDate
        End Get
        Set(ByVal Value As Date)
            If dtOverDate <> Value Then
                dtOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverPersonNo() As String
        Get
            Return strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFeeAmount() As Decimal
        Get
            Return cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceType() As Int32
        Get
            Return lInvoiceType
        End Get
        Set(ByVal Value As Int32)
            If lInvoiceType <> Value Then
                lInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CancelNote() As String
        Get
            Return strCancelNote
        End Get
        Set(ByVal Value As String)
            If strCancelNote <> Value Then
                strCancelNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransFlag() As Int32
        Get
            Return lTransFlag
        End Get
        Set(ByVal Value As Int32)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransDate() As Date
        Get
            Return dtTransDate
        End Get
        Set(ByVal Value As Date)
            If dtTransDate <> Value Then
                dtTransDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CustomerCode() As String
        Get
            Return strCustomerCode
        End Get
        Set(ByVal Value As String)
            If strCustomerCode <> Value Then
                strCustomerCode = Value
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
    Public Property USDExchangeRate() As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cUSDExchangeRate <> Value Then
                cUSDExchangeRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DRCode() As String
        Get
            Return strDRCode
        End Get
        Set(ByVal Value As String)
            If strDRCode <> Value Then
                strDRCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property BLCode() As String
        Get
            Return strBLCode
        End Get
        Set(ByVal Value As String)
            If strBLCode <> Value Then
                strBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VessleName() As String
        Get
            Return strVessleName
        End Get
        Set(ByVal Value As String)
            If strVessleName <> Value Then
                strVessleName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Voyage() As String
        Get
            Return strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckExchRate also uses this date: it looks up a rate with ExchDate on or before this day.
    ''' With the ClearData default, only rates dated on or before 1900-01-01 qualify.
    ''' </summary>
    Public Property ShippingDate() As Date
        Get
            Return dtShippingDate
        End Get
        Set(ByVal Value As Date)
            If dtShippingDate <> Value Then
                dtShippingDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConNote() As String
        Get
            Return strConNote
        End Get
        Set(ByVal Value As String)
            If strConNote <> Value Then
                strConNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CargoNameC() As String
        Get
            Return strCargoNameC
        End Get
        Set(ByVal Value As String)
            If strCargoNameC <> Value Then
                strCargoNameC = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property LoadingPortName() As String
        Get
            Return strLoadingPortName
        End Get
        Set(ByVal Value As String)
            If strLoadingPortName <> Value Then
                strLoadingPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property DeliveryPortName() As String
        Get
            Return strDeliveryPortName
        End Get
        Set(ByVal Value As String)
            If strDeliveryPortName <> Value Then
                strDeliveryPortName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property QtyCount() As Decimal
        Get
            Return cQtyCount
        End Get
        Set(ByVal Value As Decimal)
            If cQtyCount <> Value Then
                cQtyCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property WTCount() As Decimal
        Get
            Return cWTCount
        End Get
        Set(ByVal Value As Decimal)
            If cWTCount <> Value Then
                cWTCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VolCount() As Decimal
        Get
            Return cVolCount
        End Get
        Set(ByVal Value As Decimal)
            If cVolCount <> Value Then
                cVolCount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Package() As String
        Get
            Return strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TotalTaxAmount() As Decimal
        Get
            Return cTotalTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalTaxAmount <> Value Then
                cTotalTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TaxRate() As Decimal
        Get
            Return cTaxRate
        End Get
        Set(ByVal Value As Decimal)
            If cTaxRate <> Value Then
                cTaxRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property VATNote() As String
        Get
            Return strVATNote
        End Get
        Set(ByVal Value As String)
            If strVATNote <> Value Then
                strVATNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property PrintFeeName() As String
        Get
            Return strPrintFeeName
        End Get
        Set(ByVal Value As String)
            If strPrintFeeName <> Value Then
                strPrintFeeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

#End Region
#Region " Data Access Control "
    ''' <summary>
    ''' Reads row lKey into the fields and marks the object ObjLoaded. Any failure goes through L1,
    ''' whether a missing connection, an absent row or a runtime error. L1 calls ClearData, so
    ''' whatever the object held before the call is discarded.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        ' With no argument, the current InvoiceID is used. A freshly cleared object (ID -1)
        ' therefore returns False here without touching the connection or the fields, because this
        ' return bypasses L1.
        If lKey < 0 Then lKey = lInvoiceID
        If lKey < 0 Then Return False
        Dim bolReturn As Boolean = False
        If G_objService.DB_IsConnect() = True Then
            ' LoadDataFromDB sets every field except the ID and the status. Those two are assigned
            ' here, and only after the read succeeds.
            If LoadDataFromDB(lKey) = True Then
                lInvoiceID = lKey
                bolReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
        Return bolReturn
L1:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Turns the object into an unsaved duplicate of row lKey. After True, SaveToDB inserts a new
    ''' row with the same values, apart from the columns that SaveToDB and GetInsertSQL fill
    ''' themselves.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Int32 = -1) As Boolean
        If lKey < 0 Then lKey = lInvoiceID
        If lKey < 0 Then Return False
        ' When this invoice is already loaded and unchanged, nothing is reread; InvoiceID becomes
        ' -1 as below, and SaveToDB sets the new ID on insert.
        If lKey = lInvoiceID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded Then
            lInvoiceID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
            Return True
        End If
        ' In every other case the row is reread, including an ObjChanged object with the same ID,
        ' so unsaved edits are dropped. A failed read leaves the object cleared by LoadFromDB.
        If LoadFromDB(lKey) = True Then
            lInvoiceID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Writes the object according to lObjStatus and returns True for ObjLoaded without touching
    ''' the database. For NewObj, SetFlowNo, CheckExchRate and the ClassNo default run before
    ''' GetInsertSQL, so their results go into the insert; for ObjChanged only CheckExchRate runs.
    ''' Fields changed by these steps stay changed even when the write then fails. On failure
    ''' lObjStatus is left as it was, so the same call can be repeated.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        If G_objService.DB_IsConnect() = True Then
            ' This runs before the status switch, so even an unchanged ObjLoaded object gets the
            ' checked rate in memory, though nothing is written for it.
            cTaxRate = CheckTaxRate(cTaxRate)
            Dim strSQL As String
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NewObj
                    SetFlowNo()
                    CheckExchRate()
                    If strClassNo.Length = 0 Then strClassNo = G_objService.LG_GetParaStr(106)
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the key of the new row. A value of zero or less
                    ' counts as a failed insert, and the full SQL is appended to the error text.
                    lInvoiceID = G_objService.DB_GetInsertID(strSQL, False)
                    If lInvoiceID > 0 Then
                        ' The invoice code is pushed to the linked SvcAccount rows before the
                        ' status becomes ObjLoaded. That step's result is not checked, so the save
                        ' still returns True if it fails.
                        SubSaveInvoCodeToAccount()
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!" & strSQL
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
                    CheckExchRate()
                    strSQL = GetUpdateSQL()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        SubSaveInvoCodeToAccount()
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                    Return True
                ' ObjLost or any other status goes to the error handler with a status message, and
                ' nothing is written.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ''' <summary>
    ''' Deletes row lKey, its dependent rows from DeleteOthers and the links to it, in one SQL
    ''' batch. It first loads the row into this object, replacing the current fields, so the flag
    ''' check and DeleteOthers use stored values, not unsaved edits. On success the deletion is
    ''' logged and the object cleared. When a flag blocks it, False is returned and the object stays
    ''' loaded with that row.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Int32 = -1) As Boolean
        On Error GoTo L1
        If lKey < 0 Then lKey = lInvoiceID
        ' With no key and no current ID, it fails with a message and touches neither the database
        ' nor the fields.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False
        Dim strSQL As String
        If G_objService.DB_IsConnect() = True Then
            ' A failed load has already cleared the object; the error text is replaced here and L1
            ' then appends ErrorToString.
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            ' Any print, check, receive or over flag other than 0 blocks the delete. This return
            ' skips L1, so ErrorToString is not appended to the message.
            If lPrintFlag <> 0 Or lCheckFlag <> 0 Or lReceiveFlag <> 0 Or lOverFlag <> 0 Then
                strErrorMsg = "已经打印对帐,签收或者销帐,不可删除!"
                Return False
            End If
            ' DeleteOthers runs first, so its statements read lInvoiceID and the order IDs of the
            ' row just loaded. The invoice row itself is deleted last in the same batch.
            ' LoadFromDB set lInvoiceID to lKey, so both parts target the same invoice.
            strSQL = DeleteOthers()
            strSQL = strSQL & "Delete SvcInvoice Where InvoiceID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' The log line is built from the loaded fields before ClearData wipes them below,
                ' and is keyed by the row's OrderBillID.
                G_objService.LG_WriteToLog(GetLogString(), lOrderBillID)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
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
        ' Reached only after a successful delete. It resets every field, leaving InvoiceID -1 and
        ' status NewObj.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

#End Region
#Region " Private Database Access "
    ''' <summary>
    ''' Fills every field except InvoiceID and lObjStatus from the row with key lKey. Numbers go
    ''' through SB_MyVal, text through SB_MyTrim and dates through DB_MyDate. It returns False when
    ''' no row matches or any read raises an error, such as a column the table lacks. The recordset
    ''' is closed on each path where it was opened.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Int32) As Boolean
        On Error GoTo L0
        LoadDataFromDB = False
        Dim rsTmp As Recordset = G_objService.DB_ExecSelectSQL("Select * From SvcInvoice Where InvoiceID = " & lKey, False)
        If rsTmp.EOF = True Then
            rsTmp.Close()
            Return False
        End If
        ' This is set before the field reads; if one of them raises an error, L0 still returns
        ' False.
        LoadDataFromDB = True
        lOrderBillID = G_objService.SB_MyVal(rsTmp.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsTmp.Fields("HBillID").Value)
        lOrderQuantityID = G_objService.SB_MyVal(rsTmp.Fields("OrderQuantityID").Value)
        lOrderPortID = G_objService.SB_MyVal(rsTmp.Fields("OrderPortID").Value)
        lOrderSeaID = G_objService.SB_MyVal(rsTmp.Fields("OrderSeaID").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(rsTmp.Fields("OrderVslvoyageID").Value)
        strAccountCode = G_objService.SB_MyTrim(rsTmp.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rsTmp.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(rsTmp.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(rsTmp.Fields("CheckCode").Value)
        strSubAccountCode = G_objService.SB_MyTrim(rsTmp.Fields("SubAccountCode").Value)
        strAccountObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("AccountObjectNo").Value)
        strTitleObjectNo = G_objService.SB_MyTrim(rsTmp.Fields("TitleObjectNo").Value)
        strObjectName = G_objService.SB_MyTrim(rsTmp.Fields("ObjectName").Value)
        cTotalFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("TotalFeeAmount").Value)
        lAccountType = G_objService.SB_MyVal(rsTmp.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
        lAccBillPayType = G_objService.SB_MyVal(rsTmp.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(rsTmp.Fields("AccountPayType").Value)
        lStatusInvoiceType = G_objService.SB_MyVal(rsTmp.Fields("StatusInvoiceType").Value)
        strInvoiceNote = G_objService.SB_MyTrim(rsTmp.Fields("InvoiceNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rsTmp.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsTmp.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("LatestPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(rsTmp.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(rsTmp.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsTmp.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsTmp.Fields("DepartmentNo").Value)
        strInvoHBLCode = G_objService.SB_MyTrim(rsTmp.Fields("InvoHBLCode").Value)
        lCheckFlag = G_objService.SB_MyVal(rsTmp.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rsTmp.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(rsTmp.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(rsTmp.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(rsTmp.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rsTmp.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsTmp.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsTmp.Fields("OverPersonNo").Value)
        cOverFeeAmount = G_objService.SB_MyVal(rsTmp.Fields("OverFeeAmount").Value)
        lInvoiceType = G_objService.SB_MyVal(rsTmp.Fields("InvoiceType").Value)
        strCancelNote = G_objService.SB_MyTrim(rsTmp.Fields("CancelNote").Value)
        lTransFlag = G_objService.SB_MyVal(rsTmp.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rsTmp.Fields("TransDate").Value)
        strCustomerCode = G_objService.SB_MyTrim(rsTmp.Fields("CustomerCode").Value)
        strSalesNo = G_objService.SB_MyTrim(rsTmp.Fields("SalesNo").Value)
        cUSDExchangeRate = G_objService.SB_MyVal(rsTmp.Fields("USDExchangeRate").Value)
        strDRCode = G_objService.SB_MyTrim(rsTmp.Fields("DRCode").Value)
        strBLCode = G_objService.SB_MyTrim(rsTmp.Fields("BLCode").Value)
        strVessleName = G_objService.SB_MyTrim(rsTmp.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(rsTmp.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(rsTmp.Fields("ShippingDate").Value)
        strConNote = G_objService.SB_MyTrim(rsTmp.Fields("ConNote").Value)
        strCargoNameC = G_objService.SB_MyTrim(rsTmp.Fields("CargoNameC").Value)
        strLoadingPortName = G_objService.SB_MyTrim(rsTmp.Fields("LoadingPortName").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(rsTmp.Fields("DeliveryPortName").Value)
        cQtyCount = G_objService.SB_MyVal(rsTmp.Fields("QtyCount").Value)
        cWTCount = G_objService.SB_MyVal(rsTmp.Fields("WTCount").Value)
        cVolCount = G_objService.SB_MyVal(rsTmp.Fields("VolCount").Value)
        strPackage = G_objService.SB_MyTrim(rsTmp.Fields("Package").Value)
        cTotalTaxAmount = G_objService.SB_MyVal(rsTmp.Fields("TotalTaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(rsTmp.Fields("TaxRate").Value)
        strVATNote = G_objService.SB_MyTrim(rsTmp.Fields("VATNote").Value)
        strSectionNo = G_objService.SB_MyTrim(rsTmp.Fields("SectionNo").Value)
        strPrintFeeName = G_objService.SB_MyTrim(rsTmp.Fields("PrintFeeName").Value)
        rsTmp.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        If Not rsTmp Is Nothing AndAlso rsTmp.State <> ObjectStateEnum.adStateClosed Then rsTmp.Close()
        Return False
    End Function
    ''' <summary>
    ''' Builds one Update that rewrites every column of the row keyed by lInvoiceID, not only the
    ''' changed ones. Text goes through SB_FormatSQLString inside single quotes, and numbers are
    ''' concatenated as they are. Dates use the 24-hour pattern yyyy-MM-dd HH:mm:ss, so the
    ''' ClearData default is written as 1900-01-01 00:00:00.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String

        strSQL = "Update SvcInvoice Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "OrderQuantityID=" & lOrderQuantityID & ","
        strSQL = strSQL & "OrderPortID=" & lOrderPortID & ","
        strSQL = strSQL & "OrderSeaID=" & lOrderSeaID & ","
        strSQL = strSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strSQL = strSQL & "AccountCode='" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "AccountObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "TitleObjectNo='" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & "TotalFeeAmount=" & cTotalFeeAmount & ","
        strSQL = strSQL & "AccountType=" & lAccountType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "AccBillPayType=" & lAccBillPayType & ","
        strSQL = strSQL & "AccountPayType=" & lAccountPayType & ","
        strSQL = strSQL & "StatusInvoiceType=" & lStatusInvoiceType & ","
        strSQL = strSQL & "InvoiceNote='" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo always come from SB_GetTimeNow() and parameter 101. Each
        ' save stamps the current time and that parameter's value, whatever the fields hold.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & "PrintFlag=" & lPrintFlag & ","
        strSQL = strSQL & "PrintDate='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PrintPersonNo='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "InvoHBLCode='" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "ReceiveFlag=" & lReceiveFlag & ","
        strSQL = strSQL & "ReceiveDate='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceivePersonNo='" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "OverFeeAmount=" & cOverFeeAmount & ","
        strSQL = strSQL & "InvoiceType=" & lInvoiceType & ","
        strSQL = strSQL & "CancelNote='" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & "TransFlag=" & lTransFlag & ","
        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strSQL = strSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ConNote='" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "LoadingPortName='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSQL = strSQL & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & "QtyCount=" & cQtyCount & ","
        strSQL = strSQL & "WTCount=" & cWTCount & ","
        strSQL = strSQL & "VolCount=" & cVolCount & ","
        strSQL = strSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "VATNote='" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & "TotalTaxAmount=" & cTotalTaxAmount & ","
        strSQL = strSQL & "TaxRate=" & cTaxRate & ","
        strSQL = strSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "'"
        strSQL = strSQL & " Where InvoiceID=" & lInvoiceID
        Return strSQL

    End Function
    ''' <summary>
    ''' Builds the Insert for a NewObj save. InvoiceID is not listed; SaveToDB takes the new key
    ''' from DB_GetInsertID. The column list and the value list are paired by position, so a column
    ''' added or moved in one list must be added or moved at the same place in the other.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String

        strSQL = "Insert Into SvcInvoice ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "OrderQuantityID,"
        strSQL = strSQL & "OrderPortID,"
        strSQL = strSQL & "OrderSeaID,"
        strSQL = strSQL & "OrderVslvoyageID,"
        strSQL = strSQL & "AccountCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"
        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "AccountObjectNo,"
        strSQL = strSQL & "TitleObjectNo,"
        strSQL = strSQL & "ObjectName,"
        strSQL = strSQL & "TotalFeeAmount,"
        strSQL = strSQL & "AccountType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "AccBillPayType,"
        strSQL = strSQL & "AccountPayType,"
        strSQL = strSQL & "StatusInvoiceType,"
        strSQL = strSQL & "InvoiceNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "PrintFlag,"
        strSQL = strSQL & "PrintDate,"
        strSQL = strSQL & "PrintPersonNo,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "InvoHBLCode,"
        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"
        strSQL = strSQL & "ReceiveFlag,"
        strSQL = strSQL & "ReceiveDate,"
        strSQL = strSQL & "ReceivePersonNo,"
        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "InvoiceType,"
        strSQL = strSQL & "CancelNote,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "CustomerCode,"
        strSQL = strSQL & "SalesNo,"
        strSQL = strSQL & "USDExchangeRate,"
        strSQL = strSQL & "DRCode,"
        strSQL = strSQL & "BLCode,"
        strSQL = strSQL & "VessleName,"
        strSQL = strSQL & "Voyage,"
        strSQL = strSQL & "ShippingDate,"
        strSQL = strSQL & "ConNote,"
        strSQL = strSQL & "CargoNameC,"
        strSQL = strSQL & "LoadingPortName,"
        strSQL = strSQL & "DeliveryPortName,"
        strSQL = strSQL & "QtyCount,"
        strSQL = strSQL & "WTCount,"
        strSQL = strSQL & "VolCount,"
        strSQL = strSQL & "Package,"
        ' VATNote comes before TotalTaxAmount here, unlike the field order, and the value list
        ' below follows the same order.
        strSQL = strSQL & "VATNote,"
        strSQL = strSQL & "TotalTaxAmount,"
        strSQL = strSQL & "TaxRate,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "PrintFeeName"
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lOrderQuantityID & ","
        strSQL = strSQL & lOrderPortID & ","
        strSQL = strSQL & lOrderSeaID & ","
        strSQL = strSQL & lOrderVslvoyageID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & cTotalFeeAmount & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lAccBillPayType & ","
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & lStatusInvoiceType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Same rule as the update: the last-change columns take the current time and parameter
        ' 101, not the fields.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & lPrintFlag & ","
        strSQL = strSQL & "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & lReceiveFlag & ","
        strSQL = strSQL & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & cOverFeeAmount & ","
        strSQL = strSQL & lInvoiceType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strSQL = strSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strSQL = strSQL & cQtyCount & ","
        strSQL = strSQL & cWTCount & ","
        strSQL = strSQL & cVolCount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & cTotalTaxAmount & ","
        strSQL = strSQL & cTaxRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "'"
        strSQL = strSQL & ")"
        Return strSQL

    End Function

#End Region
#Region " Private Methods Implement "
    ''' <summary>
    ''' Resets the object to a fresh NewObj with InvoiceID -1. With bCopy True, these fields keep
    ''' their values: the account and title object numbers, object name, account, currency,
    ''' credit-debit and both pay types, class, department, InvoHBLCode and invoice type. All other
    ''' fields are reset either way. LoadFromDB and Delete also call it.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        If bCopy = False Then
            strAccountObjectNo = ""
            strTitleObjectNo = ""
            lAccountType = 0
            lCurrencyType = 0
            lCreditDebitType = 0
            lAccBillPayType = 0
            lAccountPayType = 0
            strObjectName = ""
            strClassNo = ""
            strDepartmentNo = ""
            strInvoHBLCode = ""
            lInvoiceType = 0

        End If
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NewObj
        cTotalFeeAmount = 0.0#
        ' -1 is the no-row marker. LoadFromDB and CopyFromDB return False for it when called
        ' without a key, and DeleteOthers skips order IDs that are not above zero.
        lInvoiceID = -1
        lOrderBillID = -1
        lHBillID = -1
        lOrderQuantityID = -1
        lOrderPortID = -1
        lOrderSeaID = -1
        lOrderVslvoyageID = -1
        strAccountCode = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        strSubAccountCode = ""
        lStatusInvoiceType = 0
        strInvoiceNote = ""
        ' Dates are reset from the string 1900-01-01 through implicit conversion. OverAccount
        ' treats the same value in its strOpDate argument as no date given.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        lPrintFlag = 0
        dtPrintDate = "1900-01-01"
        strPrintPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        lReceiveFlag = 0
        dtReceiveDate = "1900-01-01"
        strReceivePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        cOverFeeAmount = 0.0#
        strCancelNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        strCustomerCode = ""
        strSalesNo = ""
        cUSDExchangeRate = 0.0#
        strDRCode = ""
        strBLCode = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        strConNote = ""
        strCargoNameC = ""
        strLoadingPortName = ""
        strDeliveryPortName = ""
        cQtyCount = 0.0#
        cWTCount = 0.0#
        cVolCount = 0.0#
        strPackage = ""
        cTotalTaxAmount = 0.0#
        ' New objects start with TaxRate 1000, the same figure CheckAccountTotalFee uses in its
        ' tax formula. SaveToDB still passes the value through CheckTaxRate.
        cTaxRate = 1000
        strVATNote = ""
        strSectionNo = ""
        strPrintFeeName = ""
    End Sub
    Private Sub SetDefaultNew()
        ClearData()
    End Sub
    ''' <summary>
    ''' Only ObjLoaded moves, to ObjChanged. An edited unsaved NewObj stays new so it is still
    ''' inserted, an ObjChanged object stays changed, and ObjLost is left alone so SaveToDB keeps
    ''' refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.NewObj
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.ObjChanged
            Case CalvoBex.SysConst.SysObjStatusConstants.ObjLost
        End Select
    End Sub
    ''' <summary>
    ''' Returns statements separated by vbCrLf, which Delete runs ahead of its own Delete in one
    ''' batch. Every statement uses the loaded lInvoiceID and order IDs, so the object must hold the
    ''' row being deleted. Linked account and order-fee rows are unlinked by setting their ID to -1,
    ''' not deleted.
    ''' </summary>
    Private Function DeleteOthers() As String
        Dim strTmp As String = ""
        '删除委托书
        If lOrderQuantityID > 0 Then
            strTmp = strTmp & "Delete SvcOrderQuantity Where OrderQuantityID=" & lOrderQuantityID & vbCrLf
        End If
        '删除委托定舱
        If lOrderPortID > 0 Then
            strTmp = strTmp & "Delete SvcOrderPort Where OrderPortId=" & lOrderPortID & vbCrLf
        End If
        If lOrderVslvoyageID > 0 Then
            strTmp = strTmp & "Delete SvcOrderVslvoyage Where OrderVslvoyageID=" & lOrderVslvoyageID & vbCrLf
        End If
        '删除工作表
        If lOrderSeaID > 0 Then
            strTmp = strTmp & "Delete SvcOrderSea Where OrderSeaID=" & lOrderSeaID & vbCrLf
        End If
        '删除缴费金额
        strTmp = strTmp & "Delete SvcInvoiceFee Where InvoiceID=" & lInvoiceID & vbCrLf
        '取消合票对象和费用中对此对象的关联
        strTmp = strTmp & "Update SvcAccount Set InvoID=-1 Where InvoID=" & lInvoiceID & vbCrLf
        strTmp = strTmp & "Update SvcOrderFee Set InvoiceID=-1 Where InvoiceID=" & lInvoiceID & vbCrLf
        Return strTmp
    End Function
    ''' <summary>
    ''' Recalculates TotalFeeAmount, TotalTaxAmount and CreditDebitType for invoice lInvoID from its
    ''' SvcInvoiceFee rows and writes just those three columns. The new values are set in memory
    ''' without ChangeObjStatus. When system value 270 is above zero and the invoice is empty and
    ''' untouched, it is deleted, and the result of Delete becomes the return value.
    ''' </summary>
    Public Function CheckAccountTotalFee(ByVal lInvoID As Int32) As Boolean
        If lInvoID <= 0 Then Return False
        ' The object is reloaded unless it already holds lInvoID as ObjLoaded or ObjChanged. In
        ' that case unsaved edits stay in memory but are not written here. A failed reload clears
        ' the object and returns False.
        If (lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded And lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.ObjChanged) Or lInvoiceID <> lInvoID Then
            If LoadFromDB(lInvoID) = False Then Return False
        End If
        If lInvoiceID <= 0 Then Return False
        Dim dblTmp, dblCredit, dblDebit As Double
        Dim lTmp As Int32
        Dim lCount As Int32 = 0
        Dim rsTmp As Recordset
        Dim strSQL As String
        Dim bolFlag As Boolean
        Dim dblTmpTax As Double
        dblDebit = 0
        dblCredit = 0
        ' The tax total restarts at zero on each run, so it reflects only the current fee rows.
        cTotalTaxAmount = 0
        rsTmp = G_objService.DB_ExecSelectSQL("Select FeeAmount,CreditDebitType,TaxAmount From SvcInvoiceFee Where InvoiceID=" & lInvoiceID, False)
        While rsTmp.EOF = False
            ' Rows whose CreditDebitType equals Credit are summed into dblDebit, and all other
            ' rows into dblCredit. The branches below work on these two sums as named. FeeAmount
            ' is added as stored, sign included.
            If rsTmp.Fields("CreditDebitType").Value = CalvoBex.SysConst.SvcCreditDebitConstants.Credit Then
                dblDebit = dblDebit + rsTmp.Fields("FeeAmount").Value
            Else
                dblCredit = dblCredit + rsTmp.Fields("FeeAmount").Value
            End If
            dblTmpTax = G_objService.SB_MyVal(rsTmp.Fields("TaxAmount").Value)
            ' For a row whose TaxAmount is above 1000, the tax is FeeAmount × (1 − 1000 /
            ' TaxAmount), rounded to two places. Example: FeeAmount 106 with TaxAmount 1060 gives
            ' 106 × 60/1060 = 6.00. Rows with TaxAmount 1000 or less add no tax, but every row
            ' still counts in lCount.
            If dblTmpTax > 1000 Then
                cTotalTaxAmount = CType(cTotalTaxAmount + Math.Round(G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value) * (1 - 1000 / dblTmpTax), 2), Decimal)
            End If
            lCount = lCount + 1
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        bolFlag = False
        ' Special case: when dblDebit is zero and dblCredit is negative, the total keeps its
        ' negative sign and the type is Debit, so dblCredit −50 gives TotalFeeAmount −50. The next
        ' block mirrors this with the sums swapped, and the two cannot both apply.
        If dblDebit = 0 And dblCredit < 0 Then
            lCreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit
            cTotalFeeAmount = CType(dblCredit, Decimal)
            bolFlag = True
        End If
        If dblCredit = 0 And dblDebit < 0 Then
            lCreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Credit
            cTotalFeeAmount = CType(dblDebit, Decimal)
            bolFlag = True
        End If
        If bolFlag = False Then
            ' General case: the balance is dblCredit − dblDebit, with type Debit when it is zero
            ' or positive and Credit when negative, and the stored total is its absolute value.
            ' Examples: dblCredit 500 and dblDebit 200 give Debit 300; 100 and 250 give Credit
            ' 150; no rows at all give Debit 0.
            If dblCredit - dblDebit >= 0 Then
                lTmp = CalvoBex.SysConst.SvcCreditDebitConstants.Debit
            Else
                lTmp = CalvoBex.SysConst.SvcCreditDebitConstants.Credit
            End If
            dblTmp = Math.Abs(dblCredit - dblDebit)
            lCreditDebitType = lTmp
            ' Only this branch formats the in-memory total with SB_MyFormatCurrency. The Update
            ' below formats it in every case.
            cTotalFeeAmount = CType(G_objService.SB_MyFormatCurrency(dblTmp), Decimal)
        End If

        ' Only these three columns are written. InvoiceCode, the flags and any other fields in
        ' memory are not saved here.
        strSQL = "Update SvcInvoice Set TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(CType(cTotalFeeAmount, Double)) & ",TotalTaxAmount=" & cTotalTaxAmount.ToString & ",CreditDebitType=" & lCreditDebitType & " Where InvoiceID=" & lInvoiceID & vbCrLf
        '预留字段270(如果设置了欠票自删除，则删除它)
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Val(G_objService.DB_GetSystemValue(270)) > 0 Then
            ' The automatic delete needs every flag at 0, no invoice code, a zero total and no fee
            ' rows. Delete then reloads the row, runs DeleteOthers and clears this object.
            If lCheckFlag = 0 And lReceiveFlag = 0 And lOverFlag = 0 And lPrintFlag = 0 And strInvoiceCode.Length = 0 And cTotalFeeAmount = 0 And lCount = 0 Then
                CheckAccountTotalFee = Delete(lInvoiceID)
            End If
        End If

    End Function
    ''' <summary>
    ''' Applies an operation to the stored invoice lInvoID rather than to this object. lOperateType
    ''' picks the flag group: 1 CheckFlag, 2 ReceiveFlag, 3 OverFlag (the default), 4 PrintFlag, 5
    ''' cancel. lOprate is the flag value to store and must be nonzero. The object must be NewObj
    ''' because its nonempty fields are written onto the target row as extra columns. Returns False
    ''' if the batch fails, otherwise the result of OverInvoAcc.
    ''' </summary>
    Public Function OverAccount(ByVal lOprate As Int32, ByVal lInvoID As Int32, Optional ByVal lOperateType As Int32 = 3, Optional ByRef strOpDate As String = "1900-01-01", Optional ByVal lVoucherID As Int32 = -1) As Boolean
        Dim strSQL, strDis, strSet, strOperate, strWhere As String
        strSQL = ""
        strDis = ""
        strSet = ""
        strWhere = ""
        strOperate = ""
        If lOprate = 0 Then
            strErrorMsg = "必须选择进行的操作!"
            Return False
        End If
        If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.NewObj Then
            strErrorMsg = "帐单对象当前状态必须为新增!"
            Return False
        End If
        ' strOpDate is converted to a date, and anything within one day of 1900-01-01, including
        ' the default, becomes Now(). For example, 1900-01-02 gives a difference of 1 and is
        ' replaced, while 1900-01-03 is kept. A string that cannot be converted raises an error
        ' that is not handled here.
        Dim dtTmp As Date = strOpDate
        If DateDiff(DateInterval.Day, CType("1900-01-01", Date), dtTmp) <= 1 Then dtTmp = Now()
        If lInvoID <= 0 Then
            strErrorMsg = "并票ID号不对!"
            Return False
        End If
        ' strDis collects optional columns from this object's fields. Only a positive pay type and
        ' nonempty codes are included, so empty fields leave the target's values untouched.
        If lAccountPayType > 0 Then
            strDis = strDis & "AccountPayType=" & lAccountPayType & ","
        End If
        If strCallCode <> "" Then strDis = strDis & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        If strCheckCode <> "" Then strDis = strDis & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        If strInvoiceCode <> "" Then strDis = strDis & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        If strClassNo <> "" Then strDis = strDis & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        If strSubAccountCode <> "" Then strDis = strDis & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        ' The note is appended to the stored InvoiceNote after a space, instead of replacing it.
        If strInvoiceNote <> "" Then strDis = strDis & "InvoiceNote=InvoiceNote + ' " & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"

        ' strSet stamps the chosen flag with lOprate, the operation date and parameter 101 as the
        ' person. strWhere skips rows whose flag is already 1, so repeating a completed operation
        ' updates nothing. Rows holding other flag values can still be overwritten.
        Select Case lOperateType
            Case 1
                strSet = "CheckFlag=" & lOprate & ",CheckDate='" & Format(dtTmp, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                strWhere = " And CheckFlag != 1 "
            Case 2
                strSet = "ReceiveFlag=" & lOprate & ",ReceiveDate='" & Format(dtTmp, "yyyy-MM-dd HH:mm:ss") & "',ReceivePersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                strWhere = " And ReceiveFlag != 1 "
            Case 3
                ' For OverFlag, lOprate 1 settles the full amount by copying TotalFeeAmount into
                ' OverFeeAmount. Any other value is the partial case: CheckAccOverPart must accept
                ' this object's OverFeeAmount, which is then added to the stored amount only when
                ' positive. A negative amount can pass the check on its absolute value but adds
                ' nothing.
                If lOprate = 1 Then
                    strDis = strDis & "OverFeeAmount=TotalFeeAmount,"
                Else
                    If CheckAccOverPart(lInvoID, cOverFeeAmount) = False Then Return False
                    If cOverFeeAmount > 0 Then strDis = strDis & "OverFeeAmount=OverFeeAmount + " & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
                End If
                strSet = "OverFlag=" & lOprate & ",OverDate='" & Format(dtTmp, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                strWhere = " And OverFlag != 1 "
            Case 4
                ' Printing always stamps Now() and ignores strOpDate.
                strSet = "PrintFlag=" & lOprate & ",PrintDate='" & Format(Now(), "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                strWhere = " And PrintFlag != 1 "
            Case 5
                ' Cancel replaces strDis, so the optional columns gathered above are not written.
                ' CancelNote gets the trimmed InvoiceCode, a timestamp and parameter 101 appended.
                ' The timestamp pattern uses hh, a 12-hour clock, so 15:30 appears as 03:30.
                strDis = "CancelNote=CancelNote + Rtrim(InvoiceCode) + '(" & Format(Now(), "yyyy-MM-dd hh:mm") & "*' + '" & G_objService.LG_GetParaStr(101) & ")',"
                strSet = "StatusInvoiceType=" & CalvoBex.SysConst.SvcStatusInvoiceConstants.Cancel
                strWhere = " And StatusInvoiceType != " & CalvoBex.SysConst.SvcStatusInvoiceConstants.Cancel
                strOperate = LogGetOBLFeeIDs(lInvoID)
        End Select
        ' The invoice update comes first in the batch, so the account statements added after it
        ' see any InvoiceCode set through strDis.
        strSQL = "Update SvcInvoice Set " & strDis & strSet & " Where (InvoiceID=" & lInvoID & ")" & strWhere & vbCrLf
        ' For the cancel operation type, the accounts listed in SvcInvoAcc lose their invoice code
        ' and print stamp. Order-fee and account links to this invoice are also reset to -1.
        If lOperateType = CalvoBex.SysConst.SvcSysAccountOprateConstants.Cancel Then
            strSQL = strSQL & "Update SvcAccount Set InvoiceCode='',PrintFlag=0,PrintDate='1900-01-01',PrintPersonNo='' Where AccountID In (Select AccountID From SvcInvoAcc Where InvoiceID=" & lInvoID & ")" & vbCrLf
            strSQL = strSQL & "Update SvcOrderFee Set InvoiceID=-1 Where InvoiceID=" & lInvoID & vbCrLf
            strSQL = strSQL & "Update SvcAccount Set InvoID=-1 Where InvoID=" & lInvoID & vbCrLf
        End If
        ' For the print operation type, accounts linked by InvoID take the invoice's stored code
        ' and a print stamp. GetDate() here is the database clock, while the invoice row got the
        ' local Now().
        If lOperateType = CalvoBex.SysConst.SvcSysAccountOprateConstants.Print Then
            strSQL = strSQL & "Update SvcAccount Set InvoiceCode=SvcInvoice.InvoiceCode,PrintFlag=1,PrintDate=GetDate(),PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "' From SvcAccount,SvcInvoice Where SvcAccount.InvoID=SvcInvoice.InvoiceID And (SvcInvoice.InvoiceID=" & lInvoID & ")" & vbCrLf
        End If
        Dim bolReturn As Boolean = G_objService.DB_ExecUpdateSQL(strSQL, False)
        Dim lLogID As Int32 = 0
        If bolReturn = True Then
            ' Runs only after the batch succeeds. Its result replaces bolReturn, so a failing
            ' account cascade returns False even though the invoice itself was already updated.
            bolReturn = OverInvoAcc(lOprate, lInvoID, lOperateType, dtTmp)
            Select Case lOperateType
                Case 1
                    strOperate = G_objService.DB_ConstConvert(False, 1, lOprate)
                    lLogID = 200
                Case 2
                    strOperate = G_objService.DB_ConstConvert(False, 1, lOprate)
                    lLogID = 201
                Case 3
                    strOperate = G_objService.DB_ConstConvert(False, 46, lOprate)
                    lLogID = 202
                Case 4
                    strOperate = "Print"
                    lLogID = 203
                Case 5
                    strOperate = "Cancel"
                    lLogID = 204
            End Select
            ' Log IDs 200 to 204 follow operation types 1 to 5 in order, and DB_ConstConvert
            ' supplies the text for the flag value in the check, receive and over cases. The log
            ' gets this object's codes and OverFeeAmount, not the stored row's. It is written
            ' whatever OverInvoAcc returned.
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lInvoID, lLogID, strOperate, strInvoiceCode, strCallCode, strCheckCode, strSubAccountCode, cOverFeeAmount, lAccountPayType, "", ""), False)
            strSQL = strOperate & " InvoID=" & lInvoID.ToString()
            G_objService.LG_WriteToLog(strSQL, lOrderBillID)
        End If
        Return bolReturn

    End Function
    ''' <summary>
    ''' Accepts a partial amount only when it is nonzero and strictly smaller in absolute value than
    ''' the invoice's remaining TotalFeeAmount − OverFeeAmount, and only for a row whose OverFlag is
    ''' not 1. Example: a total of 1000 with 300 already over leaves 700, so a request of 699.99
    ''' passes and 700 fails. The exact remainder has to be settled with lOprate 1. strAccID carries
    ''' the invoice ID.
    ''' </summary>
    Private Function CheckAccOverPart(ByVal strAccID As Int32, ByVal cFeeAmount As Decimal) As Boolean
        If cFeeAmount = 0 Then
            strErrorMsg = "部分销帐金额不能为零!"
            Return False
        End If
        Dim rsTmp As Recordset
        rsTmp = G_objService.DB_ExecSelectSQL("Select (TotalFeeAmount-OverFeeAmount) From SvcInvoice Where OverFlag != 1 And InvoiceID=" & strAccID, False)
        If rsTmp.EOF = False Then
            ' The remainder is compared by absolute value, so a negative remainder of −700 accepts
            ' the same requests as 700.
            If (Math.Abs(G_objService.SB_MyVal(rsTmp.Fields(0).Value)) - Math.Abs(cFeeAmount)) > 0 Then
                Return True
            Else
                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                Return False
            End If
        Else
            strErrorMsg = "此帐单为已销帐或未找到!"
            Return False
        End If
    End Function
    ''' <summary>
    ''' Moves invoice lInvoID from lFromType to lToType. It multiplies by lExchangeRate the total,
    ''' the over amount, and the unit price, amount and print amount of every SvcOrderFee row linked
    ''' by InvoiceID. Example: a total of 100 at rate 6.5 becomes 650. The object is reloaded unless
    ''' it already holds this invoice, and its currency must match lFromType.
    ''' </summary>
    Public Function ConvertCurrencyType(ByVal lInvoID As Int32, ByVal lFromType As CalvoBex.SysConst.SvcCurrencyTypeConstants, ByVal lToType As CalvoBex.SysConst.SvcCurrencyTypeConstants, ByVal lExchangeRate As Decimal) As Boolean
        If lInvoID <= 0 Then Return False
        If (lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.ObjLoaded And lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.ObjChanged) Or lInvoiceID <> lInvoID Then
            If LoadFromDB(lInvoID) = False Then Return False
        End If
        If lCurrencyType <> lFromType Then
            strErrorMsg = "源币制不对!"
            Return False
        End If
        ' The fields in memory change before the SQL runs and are not restored when it fails.
        ' lObjStatus is not touched. SvcInvoiceFee rows are not rescaled by this method.
        lCurrencyType = lToType
        cTotalFeeAmount = cTotalFeeAmount * lExchangeRate
        cOverFeeAmount = cOverFeeAmount * lExchangeRate
        Dim strSQL As String
        strSQL = "Update SvcInvoice Set TotalFeeAmount=TotalFeeAmount*" & lExchangeRate & ",OverFeeAmount=OverFeeAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where InvoiceID=" & lInvoID & vbCrLf
        strSQL = strSQL & "Update SvcOrderFee Set UnitPrice=UnitPrice*" & lExchangeRate & ",FeeAmount=FeeAmount*" & lExchangeRate & ",PrintAmount=PrintAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where InvoiceID=" & lInvoID & vbCrLf
        Return G_objService.DB_ExecUpdateSQL(strSQL, False)

    End Function

    ''' <summary>
    ''' Rebuilds the SvcInvoiceFee rows of the current invoice. Rows are read in FeeTypeNo order
    ''' into new SvcInvoiceFee objects, copying only fee type, unit, unit price, amount and
    ''' credit-debit type, with today and parameter 101 as maker. All stored rows are deleted before
    ''' any new one is saved. lOperateType 1 nets rows of equal fee type into one row each, and 2
    ''' nets everything into a single row.
    ''' </summary>
    Public Function CombineFee(ByVal lOperateType As Int32) As Boolean
        ' Without a current invoice, or with a zero or negative operation type, it returns False
        ' before reading anything.
        If lInvoiceID <= 0 Or lOperateType <= 0 Then Exit Function
        Dim rsTmp As New Recordset
        Dim strTmp As String = "Select * From SvcInvoiceFee Where InvoiceID=" & lInvoiceID & " Order By FeeTypeNo"
        G_objService.DB_GetRecordSet(rsTmp, strTmp, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        Dim lFeeCount As Int32 = rsTmp.RecordCount
        ' Sized from RecordCount of a static cursor. With no rows the bounds are 0 To -1, an empty
        ' array, and none of the loops run.
        Dim invoInvoFee(0 To lFeeCount - 1) As SvcInvoiceFee
        Dim lCount As Int32
        For lCount = 0 To lFeeCount - 1
            invoInvoFee(lCount) = New SvcInvoiceFee
            invoInvoFee(lCount).SetService(G_objService)
            invoInvoFee(lCount).FeeTypeNo = G_objService.SB_MyTrim(rsTmp.Fields("FeeTypeNo").Value)
            invoInvoFee(lCount).Unit = G_objService.SB_MyVal(rsTmp.Fields("Unit").Value)
            invoInvoFee(lCount).UnitPrice = G_objService.SB_MyVal(rsTmp.Fields("UnitPrice").Value)
            invoInvoFee(lCount).FeeAmount = G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value)
            invoInvoFee(lCount).CreditDebitType = G_objService.SB_MyVal(rsTmp.Fields("CreditDebitType").Value)
            invoInvoFee(lCount).MakingDate = Today
            invoInvoFee(lCount).MakingPersonNo = G_objService.LG_GetParaStr(101)
            rsTmp.MoveNext()
        Next
        rsTmp.Close()
        ' The delete's result is not checked. A save that fails afterwards leaves the invoice with
        ' fewer fee rows than before.
        strTmp = "Delete SvcInvoiceFee Where InvoiceID=" & lInvoiceID
        G_objService.DB_ExecSelectSQL(strTmp, False)
        ' Operation types other than 1 and 2 match no case, so the fee rows stay deleted and False
        ' is returned.
        Select Case lOperateType
            Case 1
                Dim lPre As Int32 = 0
                ' Rows arrive sorted by FeeTypeNo, so equal types are adjacent. lPre marks the
                ' first row of a run and collects the whole run. Amounts are signed with Debit
                ' positive: lPre's amount takes its own sign, and the next row's FeeAmount is
                ' added if Debit or subtracted otherwise. Example: A Debit 100, A Credit 30, B
                ' Debit 50 gives A Debit 70 (Unit 1, UnitPrice 70) and leaves B unchanged.
                For lCount = 0 To lFeeCount - 2
                    If invoInvoFee(lPre).FeeTypeNo = invoInvoFee(lCount + 1).FeeTypeNo Then
                        If invoInvoFee(lCount + 1).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit Then
                            If invoInvoFee(lPre).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit Then
                                invoInvoFee(lPre).FeeAmount = Math.Abs(invoInvoFee(lPre).FeeAmount) + invoInvoFee(lCount + 1).FeeAmount
                            Else
                                invoInvoFee(lPre).FeeAmount = -Math.Abs(invoInvoFee(lPre).FeeAmount) + invoInvoFee(lCount + 1).FeeAmount
                            End If
                        Else
                            If invoInvoFee(lPre).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit Then
                                invoInvoFee(lPre).FeeAmount = Math.Abs(invoInvoFee(lPre).FeeAmount) - invoInvoFee(lCount + 1).FeeAmount
                            Else
                                invoInvoFee(lPre).FeeAmount = -Math.Abs(invoInvoFee(lPre).FeeAmount) - invoInvoFee(lCount + 1).FeeAmount
                            End If
                        End If
                        ' A positive net stays Debit. Zero or negative becomes Credit with the
                        ' absolute amount, so a run that nets to exactly 0 is saved as Credit 0.
                        If invoInvoFee(lPre).FeeAmount > 0 Then
                            invoInvoFee(lPre).FeeAmount = invoInvoFee(lPre).FeeAmount
                            invoInvoFee(lPre).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit
                        Else
                            invoInvoFee(lPre).FeeAmount = Math.Abs(invoInvoFee(lPre).FeeAmount)
                            invoInvoFee(lPre).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Credit
                        End If
                        ' FeeNote "1" marks a row folded into lPre; the save loop writes only rows
                        ' whose FeeNote is empty.
                        invoInvoFee(lCount + 1).FeeNote = "1"
                        invoInvoFee(lPre).Unit = 1
                        invoInvoFee(lPre).UnitPrice = invoInvoFee(lPre).FeeAmount
                    Else
                        lPre = lCount + 1
                    End If
                Next
                Dim bolSaved As Boolean = True
                ' Only rows not folded into another are saved, each given the invoice ID. One
                ' failed save makes the result False, but the loop keeps saving the rest.
                For lCount = 0 To lFeeCount - 1
                    If invoInvoFee(lCount).FeeNote = "" Then
                        invoInvoFee(lCount).InvoiceID = lInvoiceID
                        If invoInvoFee(lCount).SaveToDB() = False Then bolSaved = False
                    End If
                Next
                Return bolSaved
            Case 2
                ' Net of all rows, with Debit added and everything else subtracted; for example,
                ' Debit 100 and Credit 30 give 70.
                Dim dblTotal As Decimal = 0
                For lCount = 0 To lFeeCount - 1
                    If invoInvoFee(lCount).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit Then
                        dblTotal = dblTotal + invoInvoFee(lCount).FeeAmount
                    Else
                        dblTotal = dblTotal - invoInvoFee(lCount).FeeAmount
                    End If
                Next
                ' An invoice without fee rows returns True with nothing written, and the delete
                ' above found nothing to remove.
                If lFeeCount = 0 Then Return True
                ' Element 0 is reused for the single combined row and reset with its own ClearData
                ' before the combined values are assigned.
                invoInvoFee(0).SetService(G_objService)
                invoInvoFee(0).ClearData()
                invoInvoFee(0).InvoiceID = lInvoiceID
                ' The fee type comes from system value 6005. UnitPrice keeps the sign of the total
                ' while FeeAmount is its absolute value. The type is Debit only for a positive
                ' total, so a zero total is saved as Credit 0.
                invoInvoFee(0).FeeTypeNo = G_objService.DB_GetSystemValue(6005)
                invoInvoFee(0).Unit = 1
                invoInvoFee(0).UnitPrice = dblTotal
                invoInvoFee(0).FeeAmount = Math.Abs(dblTotal)
                invoInvoFee(0).MakingDate = Today
                invoInvoFee(0).MakingPersonNo = G_objService.LG_GetParaStr(101)
                If dblTotal > 0 Then
                    invoInvoFee(0).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Debit
                Else
                    invoInvoFee(0).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.Credit
                End If
                Return invoInvoFee(0).SaveToDB()
        End Select
    End Function
    ''' <summary>
    ''' Passes an OverAccount operation on to every SvcAccount listed in SvcInvoAcc for the invoice.
    ''' Each operation type has its own system value: 201, 202, 200, 203 and 204 for types 1 to 5.
    ''' When that value is 0, or the type is outside 1 to 5, nothing happens and True is returned.
    ''' </summary>
    Private Function OverInvoAcc(ByVal lOprate As Int32, ByVal lInvoID As Int32, ByVal lOperateType As Int32, ByVal dtOpDate As Date) As Boolean
        Dim lTypeValueID As Int32
        Dim accTmp As New SvcAccount
        Select Case lOperateType
            Case 1
                lTypeValueID = 201
            Case 2
                lTypeValueID = 202
            Case 3
                lTypeValueID = 200
            Case 4
                lTypeValueID = 203
            Case 5
                lTypeValueID = 204
            Case Else
                Return True
        End Select
        If G_objService.DB_GetSystemValue(lTypeValueID) = 0 Then Return True
        Dim bolReturn As Boolean = True
        accTmp.SetService(G_objService)
        Dim rsTmp As New Recordset
        G_objService.DB_GetRecordSet(rsTmp, "Select AccountID From SvcInvoAcc Where InvoiceID=" & lInvoID, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        While rsTmp.EOF = False
            ' One SvcAccount object is reused for every row and carries this object's four codes.
            ' A failing account makes the result False and appends its message, but the loop
            ' continues with the next account.
            accTmp.InvoiceCode = strInvoiceCode
            accTmp.CallCode = strCallCode
            accTmp.CheckCode = strCheckCode
            accTmp.SubAccountCode = strSubAccountCode
            If accTmp.OverAccount(lOprate, rsTmp.Fields("AccountID").Value, lOperateType, dtOpDate, -1) = False Then
                bolReturn = False
                strErrorMsg = strErrorMsg & accTmp.ErrorMessage
            End If
            rsTmp.MoveNext()
        End While
        rsTmp.Close()
        Return bolReturn
    End Function

    ''' <summary>
    ''' Builds the text logged by Delete from the row just loaded, as pipe-separated groups of IDs,
    ''' types, codes, maker, object, amounts, flags and persons. It has to run before ClearData.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLog As String

        strLog = "(Delete Invoice) -- IDs:" & Trim(lInvoiceID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLog = strLog & " AccountType=" & Trim(lAccountType) & "," & Trim(lCurrencyType) & "," & Trim(lCreditDebitType) & "|"
        strLog = strLog & " AccountCode=" & Trim(strAccountCode) & "," & Trim(strInvoiceCode) & "," & Trim(strCallCode) & "|"
        strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLog = strLog & " Object=" & Trim(strAccountObjectNo) & "," & Trim(strObjectName) & "," & Trim(strTitleObjectNo) & "|"
        strLog = strLog & " Amount=" & cTotalFeeAmount & "," & cOverFeeAmount & "|"
        strLog = strLog & " DepNo=" & Trim(strDepartmentNo) & "," & Trim(strOverPersonNo) & "|"
        strLog = strLog & " OverFlag=" & lOverFlag & "," & Trim(lCheckFlag) & "," & Trim(lReceiveFlag) & "," & Trim(lPrintFlag) & "|"
        strLog = strLog & " OverPerson=" & strOverPersonNo & "," & Trim(strCheckPersonNo) & "," & Trim(strReceivePersonNo) & "," & Trim(strPrintPersonNo) & "|"

        Return strLog

    End Function

    ''' <summary>
    ''' Returns the OrderFeeIDs linked to lInvoID as " FeeIDs: " followed by a comma list. The
    ''' trailing comma is cut, so IDs 12 and 15 give " FeeIDs: 12,15", and no rows give " FeeIDs: ".
    ''' </summary>
    Private Function LogGetOBLFeeIDs(ByVal lInvoID As Int32) As String
        Dim rsTmp As Recordset
        Dim strTmp, strReturn As String
        strTmp = ""
        rsTmp = G_objService.DB_ExecSelectSQL("Select OrderFeeID from SvcOrderFee Where InvoiceID=" & lInvoID, False)
        While rsTmp.EOF = False
            strTmp = strTmp & rsTmp.Fields(0).Value & ","
            rsTmp.MoveNext()
        End While
        If strTmp <> "" Then strTmp = Left(strTmp, Len(strTmp) - 1)

        strReturn = " FeeIDs: " & strTmp
        Return strReturn

    End Function

    ''' <summary>
    ''' Called only from the insert branch of SaveToDB. An existing AccountCode is kept, and a blank
    ''' result from FL_GenerateFlowNo leaves the code empty without failing the save.
    ''' </summary>
    Private Sub SetFlowNo()
        If strAccountCode.Length = 0 Then
            Dim strTmp As String = G_objService.FL_GenerateFlowNo(17, "")
            If strTmp <> "" Then strAccountCode = strTmp
        End If
    End Sub
    ''' <summary>
    ''' CurrencyType 0 always gets rate 1. Any other currency keeps a rate already set unless it is
    ''' 0 or exactly 1. In that case GetDefTsExchRateNew is asked for a rate whose ExchDate is no
    ''' later than the shipping date, formatted yyyy-MM-dd.
    ''' </summary>
    Private Sub CheckExchRate()
        If lCurrencyType = 0 Then
            cUSDExchangeRate = 1.0#
        ElseIf cUSDExchangeRate = 0.0# Or cUSDExchangeRate = 1.0# Then
            ' A looked-up rate of exactly 1 is looked up again on the next save, since 1 counts as
            ' unset.
            cUSDExchangeRate = GetDefTsExchRateNew(G_objService, lCurrencyType, " And ExchDate<='" & Format(dtShippingDate, "yyyy-MM-dd") & "'")
        End If
    End Sub
    ''' <summary>
    ''' Copies a nonempty invoice code to every SvcAccount row whose InvoID is this invoice. An
    ''' empty code is not propagated, so clearing the code leaves the accounts' old value. The
    ''' update's result is ignored.
    ''' </summary>
    Private Sub SubSaveInvoCodeToAccount()
        If strInvoiceCode.Length > 0 And lInvoiceID > 0 Then
            Dim strSQL As String = "Update SvcAccount Set InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "' Where InvoID=" & lInvoiceID
            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub
    Public Function MakeWMSMonthFee() As Boolean

    End Function
#End Region
End Class
