' Holds one SvcInvoice row in memory and moves it to and from the database through the shared
' service object given to SetService, building plain SQL text for every read and write. Property
' setters turn a loaded (Idle) object Dirty, and SaveToDB uses that status to choose between an
' INSERT for New objects and an UPDATE for Dirty ones, while LoadFromDB, ClearData and CopyFromDB
' set the status back to Idle or New. Further operations recompute the invoice totals from its fee
' rows, merge fee rows, convert currency, delete the invoice with its linked rows, and set check,
' receive, over, print or cancel marks that can cascade to the linked SvcAccount rows. Most
' methods report failure by returning False, and many of them add text to ErrorMessage.
Option Strict Off
Option Explicit On

Imports ADODB

''' <summary>
''' The object works as a small state machine over lObjStatus: New after construction, ClearData, a
''' copy or a delete; Idle after a load or a save; Dirty after a property change on an Idle object.
''' An Error status is never entered here but makes SaveToDB fail.
''' </summary>
Public Class SvcInvoice
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' Current object status; the load, save, clear, copy and delete paths, ChangeObjStatus and the
    ''' ObjStatus setter are what change it.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Text of recent failures. Literal messages replace it and ErrorToString output is appended to
    ''' it; nothing here empties it before a new call starts.
    ''' </summary>
    Private strErrorMsg As String


    ''' <summary>
    ''' Database key of the row; ClearData sets -1, so a value of 0 or less marks an invoice with no
    ''' stored row yet.
    ''' </summary>
    Private lInvoiceID As Integer
    ''' <summary>
    ''' The six linked IDs default to -1; Delete removes the quantity, port, OrderVslvoyageID and
    ''' sea rows only for IDs above 0.
    ''' </summary>
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lOrderQuantityID As Integer
    Private lOrderPortID As Integer
    Private lOrderSeaID As Integer
    Private lOrderVslvoyageID As Integer
    Private strAccountCode As String
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private strSubAccountCode As String
    Private strAccountObjectNo As String
    Private strTitleObjectNo As String
    Private strObjectName As String
    ''' <summary>
    ''' Net amount of the invoice; CheckAccountTotalFee rewrites it from the fee rows and
    ''' ConvertCurrencyType scales it by the exchange rate.
    ''' </summary>
    Private cTotalFeeAmount As Decimal
    Private lAccountType As Integer
    Private lCurrencyType As Integer
    Private lCreditDebitType As Integer
    Private lAccBillPayType As Integer
    Private lAccountPayType As Integer
    Private lStatusInvoiceType As Integer
    Private strInvoiceNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' Print, check, receive and over flags are 0 when unset; any non-zero one blocks Delete, and
    ''' OverAccount writes these columns straight in the database rather than through the fields.
    ''' </summary>
    Private lPrintFlag As Integer
    Private dtPrintDate As Date
    Private strPrintPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strInvoHBLCode As String
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lReceiveFlag As Integer
    Private dtReceiveDate As Date
    Private strReceivePersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    ''' <summary>
    ''' Amount already marked over; OverAccount either copies TotalFeeAmount into the column or adds
    ''' the partial amount held here to it.
    ''' </summary>
    Private cOverFeeAmount As Decimal
    Private lInvoiceType As Integer
    Private strCancelNote As String
    Private lTransFlag As Integer
    Private dtTransDate As Date
    Private strCustomerCode As String
    Private strSalesNo As String
    ''' <summary>
    ''' Exchange rate saved with the row; CheckExchRate forces it to 1 for CNY and looks it up for
    ''' other currencies when it is 0 or 1.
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
    ''' Tax rate, reset to 1000 by ClearData and passed through modOrderBill.CheckTaxRate on every
    ''' SaveToDB before the status is checked.
    ''' </summary>
    Private cTaxRate As Decimal
    Private strVATNote As String
    Private strSectionNo As String
    Private strPrintFeeName As String


    ''' <summary>
    ''' Runs ClearData, so a fresh object starts New with every ID at -1, every date at 1900-01-01
    ''' and TaxRate 1000.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Keeps the service only when it reports a live connection; otherwise False comes back and the
    ''' service held before stays in place. Every database call in this class goes through that
    ''' object, so it must be set before any load, save or delete.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting the status directly skips ChangeObjStatus, so a caller can force New, Idle or Dirty
    ''' and thereby choose what the next SaveToDB does.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            'Returns the current object status
            ObjStatus = lObjStatus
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
    ''' Unlike the other setters this one never calls ChangeObjStatus, so changing the key of an
    ''' Idle object leaves it Idle and SaveToDB writes nothing; on a Dirty object the UPDATE then
    ''' targets the new key.
    ''' </summary>
    Public Property InvoiceID() As Integer
        Get
            'Returns the key for the object
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            lInvoiceID = Value
        End Set
    End Property
    ''' <summary>
    ''' Each setter from here on follows one pattern: a changed value is stored and ChangeObjStatus
    ''' turns Idle into Dirty, while an equal value changes nothing, so assigning the loaded value
    ''' back keeps the object Idle.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderQuantityID() As Integer
        Get
            OrderQuantityID = lOrderQuantityID
        End Get
        Set(ByVal Value As Integer)
            If lOrderQuantityID <> Value Then
                lOrderQuantityID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderPortID() As Integer
        Get
            OrderPortID = lOrderPortID
        End Get
        Set(ByVal Value As Integer)
            If lOrderPortID <> Value Then
                lOrderPortID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderSeaID() As Integer
        Get
            OrderSeaID = lOrderSeaID
        End Get
        Set(ByVal Value As Integer)
            If lOrderSeaID <> Value Then
                lOrderSeaID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderVslvoyageID() As Integer
        Get
            OrderVslvoyageID = lOrderVslvoyageID
        End Get
        Set(ByVal Value As Integer)
            If lOrderVslvoyageID <> Value Then
                lOrderVslvoyageID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A blank code on a New object is filled by SetFlowNo during SaveToDB, so an empty value here
    ''' gets a generated flow number on insert.
    ''' </summary>
    Public Property AccountCode() As String
        Get
            AccountCode = strAccountCode
        End Get
        Set(ByVal Value As String)
            ' VB string comparison treats Nothing and an empty string as equal, so swapping one
            ' for the other does not mark the object Dirty.
            If strAccountCode <> Value Then
                strAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A non-empty code is copied to the SvcAccount rows with this InvoID after each successful
    ''' insert or update, and OverAccount writes it to the target row when it is non-empty.
    ''' </summary>
    Public Property InvoiceCode() As String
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
    ''' <summary>
    ''' OverAccount writes CallCode, CheckCode and SubAccountCode to the target row only when they
    ''' are non-empty, and OverInvoAcc hands them on to each linked account.
    ''' </summary>
    Public Property CallCode() As String
        Get
            CallCode = strCallCode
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
            CheckCode = strCheckCode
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
            SubAccountCode = strSubAccountCode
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
            AccountObjectNo = strAccountObjectNo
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
            TitleObjectNo = strTitleObjectNo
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
            ObjectName = strObjectName
        End Get
        Set(ByVal Value As String)
            If strObjectName <> Value Then
                strObjectName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A total set by hand marks the object Dirty, but CheckAccountTotalFee later overwrites it
    ''' from the fee rows.
    ''' </summary>
    Public Property TotalFeeAmount() As Decimal
        Get
            TotalFeeAmount = cTotalFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalFeeAmount <> Value Then
                cTotalFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountType() As Integer
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ConvertCurrencyType runs only when this value equals its source type, and CheckExchRate
    ''' reads it to decide whether a rate lookup is needed.
    ''' </summary>
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckAccountTotalFee recomputes this from the fee rows, so a value set here lasts only until
    ''' that method runs.
    ''' </summary>
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccBillPayType() As Integer
        Get
            AccBillPayType = lAccBillPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccBillPayType <> Value Then
                lAccBillPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountPayType() As Integer
        Get
            AccountPayType = lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The cancel operation in OverAccount sets this to 10 in the database and skips rows already
    ''' at 10.
    ''' </summary>
    Public Property StatusInvoiceType() As Integer
        Get
            StatusInvoiceType = lStatusInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lStatusInvoiceType <> Value Then
                lStatusInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' OverAccount appends a non-empty note to the stored note after a space instead of replacing
    ''' it.
    ''' </summary>
    Public Property InvoiceNote() As String
        Get
            InvoiceNote = strInvoiceNote
        End Get
        Set(ByVal Value As String)
            If strInvoiceNote <> Value Then
                strInvoiceNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Dates default to 1900-01-01 and are written as yyyy-MM-dd HH:mm:ss text by both SQL
    ''' builders.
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
    ''' <summary>
    ''' The SQL builders ignore this field and LatestPersonNo: they write the service's current time
    ''' and parameter 101 instead, and neither field is refreshed after a save.
    ''' </summary>
    Public Property LatestDate() As Date
        Get
            LatestDate = dtLatestDate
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
            LatestPersonNo = strLatestPersonNo
        End Get
        Set(ByVal Value As String)
            If strLatestPersonNo <> Value Then
                strLatestPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintFlag() As Integer
        Get
            PrintFlag = lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrintFlag <> Value Then
                lPrintFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintDate() As Date
        Get
            PrintDate = dtPrintDate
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
            PrintPersonNo = strPrintPersonNo
        End Get
        Set(ByVal Value As String)
            If strPrintPersonNo <> Value Then
                strPrintPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' An empty class number on a New object is filled from parameter 106 of the service just
    ''' before the INSERT is built.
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
    Public Property InvoHBLCode() As String
        Get
            InvoHBLCode = strInvoHBLCode
        End Get
        Set(ByVal Value As String)
            If strInvoHBLCode <> Value Then
                strInvoHBLCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                lCheckFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckDate() As Date
        Get
            CheckDate = dtCheckDate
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
            CheckPersonNo = strCheckPersonNo
        End Get
        Set(ByVal Value As String)
            If strCheckPersonNo <> Value Then
                strCheckPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReceiveFlag() As Integer
        Get
            ReceiveFlag = lReceiveFlag
        End Get
        Set(ByVal Value As Integer)
            If lReceiveFlag <> Value Then
                lReceiveFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ReceiveDate() As Date
        Get
            ReceiveDate = dtReceiveDate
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
            ReceivePersonNo = strReceivePersonNo
        End Get
        Set(ByVal Value As String)
            If strReceivePersonNo <> Value Then
                strReceivePersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverFlag() As Integer
        Get
            OverFlag = lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                lOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OverDate() As Date
        Get
            OverDate = dtOverDate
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
            OverPersonNo = strOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strOverPersonNo <> Value Then
                strOverPersonNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Before a partial over in OverAccount this holds the amount to add; it must be non-zero and
    ''' smaller in absolute value than the amount still open.
    ''' </summary>
    Public Property OverFeeAmount() As Decimal
        Get
            OverFeeAmount = cOverFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cOverFeeAmount <> Value Then
                cOverFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceType() As Integer
        Get
            InvoiceType = lInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceType <> Value Then
                lInvoiceType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CancelNote() As String
        Get
            CancelNote = strCancelNote
        End Get
        Set(ByVal Value As String)
            If strCancelNote <> Value Then
                strCancelNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                lTransFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TransDate() As Date
        Get
            TransDate = dtTransDate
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
            CustomerCode = strCustomerCode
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
            SalesNo = strSalesNo
        End Get
        Set(ByVal Value As String)
            If strSalesNo <> Value Then
                strSalesNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting this to 0 or 1 on a non-CNY invoice makes the next save fetch a rate again.
    ''' </summary>
    Public Property USDExchangeRate() As Decimal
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
    Public Property DRCode() As String
        Get
            DRCode = strDRCode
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
            BLCode = strBLCode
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
            VessleName = strVessleName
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
            Voyage = strVoyage
        End Get
        Set(ByVal Value As String)
            If strVoyage <> Value Then
                strVoyage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' The exchange-rate lookup in CheckExchRate considers only rates dated on or before this day.
    ''' </summary>
    Public Property ShippingDate() As Date
        Get
            ShippingDate = dtShippingDate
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
            ConNote = strConNote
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
            CargoNameC = strCargoNameC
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
            LoadingPortName = strLoadingPortName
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
            DeliveryPortName = strDeliveryPortName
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
            QtyCount = cQtyCount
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
            WTCount = cWTCount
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
            VolCount = cVolCount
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
            Package = strPackage
        End Get
        Set(ByVal Value As String)
            If strPackage <> Value Then
                strPackage = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' CheckAccountTotalFee rebuilds this from the TaxAmount values of the fee rows.
    ''' </summary>
    Public Property TotalTaxAmount() As Decimal
        Get
            TotalTaxAmount = cTotalTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalTaxAmount <> Value Then
                cTotalTaxAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Whatever is set here is passed through modOrderBill.CheckTaxRate before SaveToDB writes it.
    ''' </summary>
    Public Property TaxRate() As Decimal
        Get
            TaxRate = cTaxRate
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
            VATNote = strVATNote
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
            SectionNo = strSectionNo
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
            PrintFeeName = strPrintFeeName
        End Get
        Set(ByVal Value As String)
            If strPrintFeeName <> Value Then
                strPrintFeeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Default key -1 means the current InvoiceID. A key still below 0 returns False at once
    ''' without touching the fields or the error text.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        Dim bResult As Boolean

        On Error GoTo NoLoad

        If lKey < 0 Then
            lKey = lInvoiceID
        End If

        If lKey < 0 Then
            LoadFromDB = False
            Exit Function
        End If

        bResult = False

        ' Only a found row sets the key and the Idle status; a missing row, a lost connection or a
        ' runtime error all jump to NoLoad.
        If G_objService.DB_IsConnect Then

            ' LoadDataFromDB fills every field except the key and the status, which are set here
            ' once the row was found.
            If LoadDataFromDB(lKey) Then

                lInvoiceID = lKey
                bResult = True

            Else

                GoTo NoLoad

            End If

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo NoLoad

        End If


        ' The object now matches the stored row, so the next SaveToDB writes nothing until a
        ' property changes.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle

        LoadFromDB = bResult


        Exit Function

' Any failure wipes the whole object through ClearData, so a failed reload loses what was held
' before and leaves the object New with key -1.
NoLoad:

        ClearData()
        ' ErrorToString adds the text of the current runtime error, if any, after the message set
        ' before the jump.
        strErrorMsg = strErrorMsg + ErrorToString()
        LoadFromDB = False


    End Function

    ''' <summary>
    ''' Loads a row and then detaches it from its key, so the next SaveToDB inserts a second row;
    ''' every loaded field, including the four flags and AccountCode, is carried into the new row.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lInvoiceID
        If lKey < 0 Then
            CopyFromDB = False
            Exit Function
        End If

        ' When this record is already loaded and Idle, only the ID and status are reset and no
        ' reload happens. A Dirty object with the same key is reloaded, and its edits are lost.
        If lKey = lInvoiceID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle Then
            lInvoiceID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
            Return True
        End If

        ' On a failed load LoadFromDB has already cleared the object, so the previous contents are
        ' gone even though False comes back.
        If LoadFromDB(lKey) Then
            lInvoiceID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
            CopyFromDB = True
        Else
            CopyFromDB = False
        End If

    End Function

    ''' <summary>
    ''' Writes the object according to its status: New inserts and takes the new key, Dirty updates
    ''' by InvoiceID, Idle succeeds without touching the database, and any other status fails.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo ErrorHandle

        If G_objService.DB_IsConnect Then

            ' The tax rate is normalised before the status check, so even an Idle save may change
            ' cTaxRate in memory while nothing is written.
            cTaxRate = modOrderBill.CheckTaxRate(cTaxRate)

            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
                    Dim strSQL As String

                    ' SetFlowNo, CheckExchRate and the ClassNo default must run before
                    ' GetInsertSQL, because the SQL text is built from the fields as they stand at
                    ' that moment.
                    SetFlowNo()
                    CheckExchRate()
                    If strClassNo.Length = 0 Then
                        strClassNo = G_objService.LG_GetParaStr(106)
                    End If
                    strSQL = GetInsertSQL()

                    ' DB_GetInsertID runs the INSERT and returns the new key; a result of 0 or
                    ' less counts as failure and puts the whole SQL text into the error message.
                    lInvoiceID = G_objService.DB_GetInsertID(strSQL, False)

                    If lInvoiceID > 0 Then

                        ' The account update runs only once the key exists, since it matches
                        ' SvcAccount rows by InvoID; its own result is not checked.
                        SubSaveInvoCodeToAccount()

                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle
                        SaveToDB = True

                    Else

                        strErrorMsg = "新增数据错误!" + strSQL
                        GoTo ErrorHandle
                    End If

                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Dirty
                    ' Dirty objects also get the exchange-rate check, so a non-CNY rate of 0 or 1
                    ' is looked up again on update.
                    CheckExchRate()
                    If G_objService.DB_ExecUpdateSQL(GetUpdateSQL(), False) Then

                        SubSaveInvoCodeToAccount()
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle

                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandle
                    End If


                Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle
                    'idle, do nothing
                    SaveToDB = True


                ' An Error status, or any value other than the three above, ends here with the
                ' state-error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandle

            End Select


        Else

            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandle

        End If


        Exit Function


' Failures leave lObjStatus unchanged, so a New object whose insert failed can be saved again.
ErrorHandle:

        strErrorMsg = strErrorMsg + ErrorToString()
        SaveToDB = False

    End Function

    ''' <summary>
    ''' Deletes an invoice after reloading it and refuses rows that were printed, checked, received
    ''' or over. Default key -1 means the current InvoiceID.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrHandle

        If lKey < 0 Then lKey = lInvoiceID
        ' Without a key from the argument or from the object, Delete fails before any database
        ' call.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"

            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect Then
            ' Loading first overwrites any unsaved edits and fills the linked IDs DeleteOthers
            ' needs; a key with no row makes the delete fail.
            If LoadFromDB(lKey) = False Then
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If

            ' This refusal returns False with only the message set; the object stays loaded and
            ' Idle.
            If lPrintFlag <> 0 Or lCheckFlag <> 0 Or lReceiveFlag <> 0 Or lOverFlag <> 0 Then
                strErrorMsg = "已经打印对帐,签收或者销帐,不可删除!"
                Exit Function
            End If

            Dim strSQL As String
            ' All statements go in one batch text separated by line breaks: linked order rows, fee
            ' rows, account and order-fee unlinking, and last the invoice row itself.
            strSQL = DeleteOthers()

            strSQL = strSQL & "Delete SvcInvoice Where InvoiceID= " & lKey

            If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                ' The log text is built from the loaded fields before ClearData wipes them.
                G_objService.LG_WriteToLog(Me.GetLogString, lOrderBillID)
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrHandle
            End If
            Delete = True

        Else

            strErrorMsg = "没有数据库联结!"
            GoTo ErrHandle
        End If
        ' After a successful delete the object is cleared and stays New with key -1.
        Me.ClearData()

        Exit Function


ErrHandle:

        strErrorMsg = strErrorMsg + ErrorToString()
        Delete = False
        Exit Function

    End Function


    ''' <summary>
    ''' Copies every column of the matching row into the fields; it sets neither the key nor the
    ''' status, which LoadFromDB handles.
    ''' </summary>
    Private Function LoadDataFromDB(ByRef lKey As Integer) As Boolean

        Dim objTmpRc As Recordset

        On Error GoTo NoLoadData


        ' The key is a number joined into the SQL text; the ByRef argument is never changed.
        objTmpRc = G_objService.DB_ExecSelectSQL("Select * From SvcInvoice Where InvoiceID = " & lKey, False)

        ' No matching row returns False without adding text to the error message.
        If objTmpRc.EOF Then
            LoadDataFromDB = False
            objTmpRc.Close()
            Exit Function
        End If

        LoadDataFromDB = True


        ' Numeric columns go through SB_MyVal, text columns through SB_MyTrim and date columns
        ' through DB_MyDate.
        lOrderBillID = G_objService.SB_MyVal(objTmpRc.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objTmpRc.Fields("HBillID").Value)
        lOrderQuantityID = G_objService.SB_MyVal(objTmpRc.Fields("OrderQuantityID").Value)
        lOrderPortID = G_objService.SB_MyVal(objTmpRc.Fields("OrderPortID").Value)
        lOrderSeaID = G_objService.SB_MyVal(objTmpRc.Fields("OrderSeaID").Value)
        lOrderVslvoyageID = G_objService.SB_MyVal(objTmpRc.Fields("OrderVslvoyageID").Value)
        strAccountCode = G_objService.SB_MyTrim(objTmpRc.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objTmpRc.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(objTmpRc.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(objTmpRc.Fields("CheckCode").Value)
        strSubAccountCode = G_objService.SB_MyTrim(objTmpRc.Fields("SubAccountCode").Value)
        strAccountObjectNo = G_objService.SB_MyTrim(objTmpRc.Fields("AccountObjectNo").Value)
        strTitleObjectNo = G_objService.SB_MyTrim(objTmpRc.Fields("TitleObjectNo").Value)
        strObjectName = G_objService.SB_MyTrim(objTmpRc.Fields("ObjectName").Value)
        cTotalFeeAmount = G_objService.SB_MyVal(objTmpRc.Fields("TotalFeeAmount").Value)
        lAccountType = G_objService.SB_MyVal(objTmpRc.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(objTmpRc.Fields("CurrencyType").Value)
        lCreditDebitType = G_objService.SB_MyVal(objTmpRc.Fields("CreditDebitType").Value)
        lAccBillPayType = G_objService.SB_MyVal(objTmpRc.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(objTmpRc.Fields("AccountPayType").Value)
        lStatusInvoiceType = G_objService.SB_MyVal(objTmpRc.Fields("StatusInvoiceType").Value)
        strInvoiceNote = G_objService.SB_MyTrim(objTmpRc.Fields("InvoiceNote").Value)
        dtMakingDate = G_objService.DB_MyDate(objTmpRc.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(objTmpRc.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("LatestPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(objTmpRc.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(objTmpRc.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objTmpRc.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objTmpRc.Fields("DepartmentNo").Value)
        strInvoHBLCode = G_objService.SB_MyTrim(objTmpRc.Fields("InvoHBLCode").Value)
        lCheckFlag = G_objService.SB_MyVal(objTmpRc.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(objTmpRc.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(objTmpRc.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(objTmpRc.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(objTmpRc.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objTmpRc.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objTmpRc.Fields("OverPersonNo").Value)
        cOverFeeAmount = G_objService.SB_MyVal(objTmpRc.Fields("OverFeeAmount").Value)
        lInvoiceType = G_objService.SB_MyVal(objTmpRc.Fields("InvoiceType").Value)
        strCancelNote = G_objService.SB_MyTrim(objTmpRc.Fields("CancelNote").Value)
        lTransFlag = G_objService.SB_MyVal(objTmpRc.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(objTmpRc.Fields("TransDate").Value)
        strCustomerCode = G_objService.SB_MyTrim(objTmpRc.Fields("CustomerCode").Value)
        strSalesNo = G_objService.SB_MyTrim(objTmpRc.Fields("SalesNo").Value)
        cUSDExchangeRate = G_objService.SB_MyVal(objTmpRc.Fields("USDExchangeRate").Value)
        strDRCode = G_objService.SB_MyTrim(objTmpRc.Fields("DRCode").Value)
        strBLCode = G_objService.SB_MyTrim(objTmpRc.Fields("BLCode").Value)
        strVessleName = G_objService.SB_MyTrim(objTmpRc.Fields("VessleName").Value)
        strVoyage = G_objService.SB_MyTrim(objTmpRc.Fields("Voyage").Value)
        dtShippingDate = G_objService.DB_MyDate(objTmpRc.Fields("ShippingDate").Value)
        strConNote = G_objService.SB_MyTrim(objTmpRc.Fields("ConNote").Value)
        strCargoNameC = G_objService.SB_MyTrim(objTmpRc.Fields("CargoNameC").Value)
        strLoadingPortName = G_objService.SB_MyTrim(objTmpRc.Fields("LoadingPortName").Value)
        strDeliveryPortName = G_objService.SB_MyTrim(objTmpRc.Fields("DeliveryPortName").Value)
        cQtyCount = G_objService.SB_MyVal(objTmpRc.Fields("QtyCount").Value)
        cWTCount = G_objService.SB_MyVal(objTmpRc.Fields("WTCount").Value)
        cVolCount = G_objService.SB_MyVal(objTmpRc.Fields("VolCount").Value)
        strPackage = G_objService.SB_MyTrim(objTmpRc.Fields("Package").Value)
        cTotalTaxAmount = G_objService.SB_MyVal(objTmpRc.Fields("TotalTaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(objTmpRc.Fields("TaxRate").Value)
        strVATNote = G_objService.SB_MyTrim(objTmpRc.Fields("VATNote").Value)
        strSectionNo = G_objService.SB_MyTrim(objTmpRc.Fields("SectionNo").Value)
        strPrintFeeName = G_objService.SB_MyTrim(objTmpRc.Fields("PrintFeeName").Value)
        ' The recordset is closed here on success, and in the handler below only while it is still
        ' open.
        objTmpRc.Close()

        Exit Function

' If a conversion fails part way, the fields read so far keep their new values; LoadFromDB then
' clears them all.
NoLoadData:
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadDataFromDB = False
        If Not objTmpRc Is Nothing AndAlso objTmpRc.State = ObjectStateEnum.adStateOpen Then objTmpRc.Close()
    End Function

    ''' <summary>
    ''' Builds one UPDATE that writes every column from the fields, keyed on lInvoiceID. Strings are
    ''' escaped with SB_FormatSQLString, numbers are appended as text, and dates use a fixed format,
    ''' so the default date becomes '1900-01-01 00:00:00'.
    ''' </summary>
    Private Function GetUpdateSQL() As String

        Dim strTmpSQL As String

        strTmpSQL = "Update SvcInvoice Set "
        strTmpSQL = strTmpSQL & "OrderBillID=" & lOrderBillID & ","
        strTmpSQL = strTmpSQL & "HBillID=" & lHBillID & ","
        strTmpSQL = strTmpSQL & "OrderQuantityID=" & lOrderQuantityID & ","
        strTmpSQL = strTmpSQL & "OrderPortID=" & lOrderPortID & ","
        strTmpSQL = strTmpSQL & "OrderSeaID=" & lOrderSeaID & ","
        strTmpSQL = strTmpSQL & "OrderVslvoyageID=" & lOrderVslvoyageID & ","
        strTmpSQL = strTmpSQL & "AccountCode='" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strTmpSQL = strTmpSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strTmpSQL = strTmpSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strTmpSQL = strTmpSQL & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strTmpSQL = strTmpSQL & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strTmpSQL = strTmpSQL & "AccountObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strTmpSQL = strTmpSQL & "TitleObjectNo='" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strTmpSQL = strTmpSQL & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strTmpSQL = strTmpSQL & "TotalFeeAmount=" & cTotalFeeAmount & ","
        strTmpSQL = strTmpSQL & "AccountType=" & lAccountType & ","
        strTmpSQL = strTmpSQL & "CurrencyType=" & lCurrencyType & ","
        strTmpSQL = strTmpSQL & "CreditDebitType=" & lCreditDebitType & ","
        strTmpSQL = strTmpSQL & "AccBillPayType=" & lAccBillPayType & ","
        strTmpSQL = strTmpSQL & "AccountPayType=" & lAccountPayType & ","
        strTmpSQL = strTmpSQL & "StatusInvoiceType=" & lStatusInvoiceType & ","
        strTmpSQL = strTmpSQL & "InvoiceNote='" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        strTmpSQL = strTmpSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo come from the service when the text is built, not from the
        ' fields.
        strTmpSQL = strTmpSQL & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strTmpSQL = strTmpSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strTmpSQL = strTmpSQL & "PrintFlag=" & lPrintFlag & ","
        strTmpSQL = strTmpSQL & "PrintDate='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "PrintPersonNo='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strTmpSQL = strTmpSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strTmpSQL = strTmpSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTmpSQL = strTmpSQL & "InvoHBLCode='" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strTmpSQL = strTmpSQL & "CheckFlag=" & lCheckFlag & ","
        strTmpSQL = strTmpSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strTmpSQL = strTmpSQL & "ReceiveFlag=" & lReceiveFlag & ","
        strTmpSQL = strTmpSQL & "ReceiveDate='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "ReceivePersonNo='" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strTmpSQL = strTmpSQL & "OverFlag=" & lOverFlag & ","
        strTmpSQL = strTmpSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strTmpSQL = strTmpSQL & "OverFeeAmount=" & cOverFeeAmount & ","
        strTmpSQL = strTmpSQL & "InvoiceType=" & lInvoiceType & ","
        strTmpSQL = strTmpSQL & "CancelNote='" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strTmpSQL = strTmpSQL & "TransFlag=" & lTransFlag & ","
        strTmpSQL = strTmpSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "CustomerCode='" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strTmpSQL = strTmpSQL & "SalesNo='" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strTmpSQL = strTmpSQL & "USDExchangeRate=" & cUSDExchangeRate & ","
        strTmpSQL = strTmpSQL & "DRCode='" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strTmpSQL = strTmpSQL & "BLCode='" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strTmpSQL = strTmpSQL & "VessleName='" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strTmpSQL = strTmpSQL & "Voyage='" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strTmpSQL = strTmpSQL & "ShippingDate='" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "ConNote='" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strTmpSQL = strTmpSQL & "CargoNameC='" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strTmpSQL = strTmpSQL & "LoadingPortName='" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strTmpSQL = strTmpSQL & "DeliveryPortName='" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strTmpSQL = strTmpSQL & "QtyCount=" & cQtyCount & ","
        strTmpSQL = strTmpSQL & "WTCount=" & cWTCount & ","
        strTmpSQL = strTmpSQL & "VolCount=" & cVolCount & ","
        strTmpSQL = strTmpSQL & "Package='" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strTmpSQL = strTmpSQL & "VATNote='" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strTmpSQL = strTmpSQL & "TotalTaxAmount=" & cTotalTaxAmount & ","
        strTmpSQL = strTmpSQL & "TaxRate=" & cTaxRate & ","
        strTmpSQL = strTmpSQL & "SectionNo='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        ' The last column has no trailing comma; a column added after it needs one here.
        strTmpSQL = strTmpSQL & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "'"

        ' Uses the key held in memory, so the object must carry the key of a stored row, as it
        ' does after LoadFromDB.
        strTmpSQL = strTmpSQL & " Where InvoiceID=" & lInvoiceID

        GetUpdateSQL = strTmpSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for a New object. The value list must keep the order of the column list;
    ''' for example Package, VATNote, TotalTaxAmount and TaxRate come in that order in both halves.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmpSQL As String


        strTmpSQL = "Insert Into SvcInvoice ("
        strTmpSQL = strTmpSQL & "OrderBillID,"
        strTmpSQL = strTmpSQL & "HBillID,"
        strTmpSQL = strTmpSQL & "OrderQuantityID,"
        strTmpSQL = strTmpSQL & "OrderPortID,"
        strTmpSQL = strTmpSQL & "OrderSeaID,"
        strTmpSQL = strTmpSQL & "OrderVslvoyageID,"
        strTmpSQL = strTmpSQL & "AccountCode,"
        strTmpSQL = strTmpSQL & "InvoiceCode,"
        strTmpSQL = strTmpSQL & "CallCode,"
        strTmpSQL = strTmpSQL & "CheckCode,"
        strTmpSQL = strTmpSQL & "SubAccountCode,"
        strTmpSQL = strTmpSQL & "AccountObjectNo,"
        strTmpSQL = strTmpSQL & "TitleObjectNo,"
        strTmpSQL = strTmpSQL & "ObjectName,"
        strTmpSQL = strTmpSQL & "TotalFeeAmount,"
        strTmpSQL = strTmpSQL & "AccountType,"
        strTmpSQL = strTmpSQL & "CurrencyType,"
        strTmpSQL = strTmpSQL & "CreditDebitType,"
        strTmpSQL = strTmpSQL & "AccBillPayType,"
        strTmpSQL = strTmpSQL & "AccountPayType,"
        strTmpSQL = strTmpSQL & "StatusInvoiceType,"
        strTmpSQL = strTmpSQL & "InvoiceNote,"
        strTmpSQL = strTmpSQL & "MakingDate,"
        strTmpSQL = strTmpSQL & "MakingPersonNo,"
        strTmpSQL = strTmpSQL & "LatestDate,"
        strTmpSQL = strTmpSQL & "LatestPersonNo,"
        strTmpSQL = strTmpSQL & "PrintFlag,"
        strTmpSQL = strTmpSQL & "PrintDate,"
        strTmpSQL = strTmpSQL & "PrintPersonNo,"
        strTmpSQL = strTmpSQL & "ClassNo,"
        strTmpSQL = strTmpSQL & "DepartmentNo,"
        strTmpSQL = strTmpSQL & "InvoHBLCode,"
        strTmpSQL = strTmpSQL & "CheckFlag,"
        strTmpSQL = strTmpSQL & "CheckDate,"
        strTmpSQL = strTmpSQL & "CheckPersonNo,"
        strTmpSQL = strTmpSQL & "ReceiveFlag,"
        strTmpSQL = strTmpSQL & "ReceiveDate,"
        strTmpSQL = strTmpSQL & "ReceivePersonNo,"
        strTmpSQL = strTmpSQL & "OverFlag,"
        strTmpSQL = strTmpSQL & "OverDate,"
        strTmpSQL = strTmpSQL & "OverPersonNo,"
        strTmpSQL = strTmpSQL & "OverFeeAmount,"
        strTmpSQL = strTmpSQL & "InvoiceType,"
        strTmpSQL = strTmpSQL & "CancelNote,"
        strTmpSQL = strTmpSQL & "TransFlag,"
        strTmpSQL = strTmpSQL & "TransDate,"
        strTmpSQL = strTmpSQL & "CustomerCode,"
        strTmpSQL = strTmpSQL & "SalesNo,"
        strTmpSQL = strTmpSQL & "USDExchangeRate,"
        strTmpSQL = strTmpSQL & "DRCode,"
        strTmpSQL = strTmpSQL & "BLCode,"
        strTmpSQL = strTmpSQL & "VessleName,"
        strTmpSQL = strTmpSQL & "Voyage,"
        strTmpSQL = strTmpSQL & "ShippingDate,"
        strTmpSQL = strTmpSQL & "ConNote,"
        strTmpSQL = strTmpSQL & "CargoNameC,"
        strTmpSQL = strTmpSQL & "LoadingPortName,"
        strTmpSQL = strTmpSQL & "DeliveryPortName,"
        strTmpSQL = strTmpSQL & "QtyCount,"
        strTmpSQL = strTmpSQL & "WTCount,"
        strTmpSQL = strTmpSQL & "VolCount,"
        strTmpSQL = strTmpSQL & "Package,"
        strTmpSQL = strTmpSQL & "VATNote,"
        strTmpSQL = strTmpSQL & "TotalTaxAmount,"
        strTmpSQL = strTmpSQL & "TaxRate,"
        strTmpSQL = strTmpSQL & "SectionNo,"
        strTmpSQL = strTmpSQL & "PrintFeeName"

        ' One value follows for each column above; moving a column without moving its value would
        ' store data in the wrong column.
        strTmpSQL = strTmpSQL & ") Values("
        strTmpSQL = strTmpSQL & lOrderBillID & ","
        strTmpSQL = strTmpSQL & lHBillID & ","
        strTmpSQL = strTmpSQL & lOrderQuantityID & ","
        strTmpSQL = strTmpSQL & lOrderPortID & ","
        strTmpSQL = strTmpSQL & lOrderSeaID & ","
        strTmpSQL = strTmpSQL & lOrderVslvoyageID & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strTmpSQL = strTmpSQL & cTotalFeeAmount & ","
        strTmpSQL = strTmpSQL & lAccountType & ","
        strTmpSQL = strTmpSQL & lCurrencyType & ","
        strTmpSQL = strTmpSQL & lCreditDebitType & ","
        strTmpSQL = strTmpSQL & lAccBillPayType & ","
        strTmpSQL = strTmpSQL & lAccountPayType & ","
        strTmpSQL = strTmpSQL & lStatusInvoiceType & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        strTmpSQL = strTmpSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in the UPDATE, the latest time and person come from the service rather than from the
        ' fields.
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_GetTimeNow() & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strTmpSQL = strTmpSQL & lPrintFlag & ","
        strTmpSQL = strTmpSQL & "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strInvoHBLCode) & "',"
        strTmpSQL = strTmpSQL & lCheckFlag & ","
        strTmpSQL = strTmpSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strTmpSQL = strTmpSQL & lReceiveFlag & ","
        strTmpSQL = strTmpSQL & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strTmpSQL = strTmpSQL & lOverFlag & ","
        strTmpSQL = strTmpSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strTmpSQL = strTmpSQL & cOverFeeAmount & ","
        strTmpSQL = strTmpSQL & lInvoiceType & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strTmpSQL = strTmpSQL & lTransFlag & ","
        strTmpSQL = strTmpSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCustomerCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strSalesNo) & "',"
        strTmpSQL = strTmpSQL & cUSDExchangeRate & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strDRCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strBLCode) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strVessleName) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strVoyage) & "',"
        strTmpSQL = strTmpSQL & "'" & Format(dtShippingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strConNote) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strCargoNameC) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strLoadingPortName) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strDeliveryPortName) & "',"
        strTmpSQL = strTmpSQL & cQtyCount & ","
        strTmpSQL = strTmpSQL & cWTCount & ","
        strTmpSQL = strTmpSQL & cVolCount & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strPackage) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strTmpSQL = strTmpSQL & cTotalTaxAmount & ","
        strTmpSQL = strTmpSQL & cTaxRate & ","
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strTmpSQL = strTmpSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "'"

        strTmpSQL = strTmpSQL & ")"

        GetInsertSQL = strTmpSQL

    End Function


    ''' <summary>
    ''' Resets the object to New with every ID at -1. With bCopy True, the account object and title
    ''' numbers, the type codes, object name, class, department, InvoHBLCode and invoice type are
    ''' kept, and every other field is reset.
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

        ' Status and total reset in both modes.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_New
        cTotalFeeAmount = 0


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
        ' The date text converts to Date because Option Strict is Off.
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
        cOverFeeAmount = 0
        strCancelNote = ""
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        strCustomerCode = ""
        strSalesNo = ""
        cUSDExchangeRate = 0
        strDRCode = ""
        strBLCode = ""
        strVessleName = ""
        strVoyage = ""
        dtShippingDate = "1900-01-01"
        strConNote = ""
        strCargoNameC = ""
        strLoadingPortName = ""
        strDeliveryPortName = ""
        cQtyCount = 0
        cWTCount = 0
        cVolCount = 0
        strPackage = ""
        cTotalTaxAmount = 0
        ' TaxRate resets to 1000, not to 0.
        cTaxRate = 1000
        strVATNote = ""
        strSectionNo = ""
        strPrintFeeName = ""
    End Sub

    ''' <summary>
    ''' Called only by the constructor.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub


    ''' <summary>
    ''' Moves only Idle to Dirty. New stays New so SaveToDB still inserts, Dirty stays Dirty, and
    ''' Error or any other value is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_New

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Dirty

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Dirty

            Case CalvoBex.SysConst.SysObjStatusConstants.SysObj_Error

        End Select
    End Sub

    ''' <summary>
    ''' Returns the SQL batch that removes or unlinks rows tied to this invoice; each statement ends
    ''' with a line break so Delete can append the invoice DELETE after it.
    ''' </summary>
    Private Function DeleteOthers() As String
        'Delete Others Related Record Firstly Here
        Dim strSQL As String

        strSQL = ""
        ' Linked order rows are deleted only for IDs above 0, so the -1 default adds no statement.
        If lOrderQuantityID > 0 Then
            strSQL = strSQL & "Delete SvcOrderQuantity Where OrderQuantityID=" & lOrderQuantityID & vbCrLf
        End If

        If lOrderPortID > 0 Then
            strSQL = strSQL & "Delete SvcOrderPort Where OrderPortId=" & lOrderPortID & vbCrLf
        End If

        If lOrderVslvoyageID > 0 Then
            strSQL = strSQL & "Delete SvcOrderVslvoyage Where OrderVslvoyageID=" & lOrderVslvoyageID & vbCrLf
        End If

        If lOrderSeaID > 0 Then
            strSQL = strSQL & "Delete SvcOrderSea Where OrderSeaID=" & lOrderSeaID & vbCrLf
        End If

        ' These three statements are always added: fee rows are deleted, while SvcAccount and
        ' SvcOrderFee rows remain with their invoice link reset to -1.
        strSQL = strSQL & "Delete SvcInvoiceFee Where InvoiceID=" & lInvoiceID & vbCrLf
        strSQL = strSQL & "Update SvcAccount Set InvoID=-1 Where InvoID=" & lInvoiceID & vbCrLf
        strSQL = strSQL & "Update SvcOrderFee Set InvoiceID=-1 Where InvoiceID=" & lInvoiceID & vbCrLf

        DeleteOthers = strSQL
    End Function

    ''' <summary>
    ''' Recomputes TotalFeeAmount, TotalTaxAmount and CreditDebitType from the SvcInvoiceFee rows
    ''' and writes them back, and may delete an empty invoice when system value 270 is above 0.
    ''' </summary>
    Public Function CheckAccountTotalFee(ByVal lInvoID As Integer) As Boolean
        Dim iCount As Integer
        Dim SrcSQL As String
        Dim rsTmp As Recordset

        Dim CDebitFee As Double
        Dim CCreditFee As Double
        Dim dFeeAmount As Double
        Dim bFeeSign As Boolean
        Dim CombineFeeName As Integer
        Dim dTmpTax As Double

        If lInvoID <= 0 Then
            CheckAccountTotalFee = False

            Exit Function

        End If


        ' The fields in memory are reused when they already belong to this key and are Idle or
        ' Dirty; otherwise the row is loaded, which fails for a missing key.
        If ((lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Dirty Or lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle) And (lInvoiceID = lInvoID)) Then
        Else
            If Not LoadFromDB(lInvoID) Then
                CheckAccountTotalFee = False
                Exit Function
            End If

        End If

        If lInvoiceID <= 0 Then

            CheckAccountTotalFee = False

        Else
            'Calculate For CreditType
            CDebitFee = 0
            CCreditFee = 0
            cTotalTaxAmount = 0
            iCount = 0

            ' Credit and debit amounts are summed separately by each row's CreditDebitType, and
            ' iCount counts rows for the empty-invoice test below.
            rsTmp = G_objService.DB_ExecSelectSQL("Select FeeAmount,CreditDebitType,TaxAmount From SvcInvoiceFee Where InvoiceID=" & lInvoiceID, False)

            While rsTmp.EOF = False
                If rsTmp.Fields("CreditDebitType").Value = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Debit Then
                    CDebitFee = CDebitFee + rsTmp.Fields("FeeAmount").Value
                Else
                    CCreditFee = CCreditFee + rsTmp.Fields("FeeAmount").Value
                End If

                ' Only rows with TaxAmount above 1000 add tax, as FeeAmount times (1 - 1000 /
                ' TaxAmount) rounded to 2 places; for example FeeAmount 106 with TaxAmount 1060
                ' adds 106 × 60 / 1060 = 6.00.
                dTmpTax = G_objService.SB_MyVal(rsTmp.Fields("TaxAmount").Value)
                If dTmpTax > 1000 Then
                    cTotalTaxAmount = System.Convert.ToDouble(cTotalTaxAmount) + System.Math.Round(G_objService.SB_MyVal(rsTmp.Fields("FeeAmount").Value) * (1.0 - 1000.0 / dTmpTax), 2)
                End If

                iCount = iCount + 1
                rsTmp.MoveNext()

            End While

            rsTmp.Close()

            bFeeSign = False
            ' When only one side has a sum and that sum is negative, that side's type and signed
            ' sum are kept as they are; for example credits summing to -50 with no debits give
            ' Credit and -50.
            If CDebitFee = 0 And CCreditFee < 0 Then
                lCreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit
                cTotalFeeAmount = CCreditFee
                bFeeSign = True
            End If

            If CCreditFee = 0 And CDebitFee < 0 Then
                lCreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Debit
                cTotalFeeAmount = CDebitFee
                bFeeSign = True
            End If


            ' Otherwise the net is credits minus debits: type 1 when it is zero or positive, 0
            ' when negative, and the total is its absolute value. Credits 300 and debits 500 give
            ' type 0 and 200; no rows at all give type 1 and 0.
            If bFeeSign = False Then
                If CCreditFee - CDebitFee >= 0 Then
                    CombineFeeName = 1
                Else
                    CombineFeeName = 0
                End If

                dFeeAmount = Math.Abs(CCreditFee - CDebitFee)

                lCreditDebitType = CombineFeeName
                cTotalFeeAmount = G_objService.SB_MyFormatCurrency(dFeeAmount)
            End If


            ' Writes the three values straight to the row; the fields in memory change too, but
            ' the status is not touched, so an Idle object stays Idle.
            SrcSQL = "Update SvcInvoice Set TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(cTotalFeeAmount) & ",TotalTaxAmount=" & cTotalTaxAmount.ToString & ",CreditDebitType=" & lCreditDebitType & " Where InvoiceID=" & lInvoiceID & vbCrLf

            CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(SrcSQL, False)

            ' When system value 270 is above 0, an invoice with no fee rows, a zero total, no
            ' invoice code and no flags set is deleted, and the result of Delete becomes the
            ' return value.
            If Val(G_objService.DB_GetSystemValue(270)) > 0 Then
                If lCheckFlag = 0 And lReceiveFlag = 0 And lOverFlag = 0 And lPrintFlag = 0 And strInvoiceCode.Length = 0 And cTotalFeeAmount = 0 And iCount = 0 Then
                    CheckAccountTotalFee = Delete(lInvoiceID)
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Applies one operation to the invoice chosen by lInvoID: lOperateType 1 check, 2 receive, 3
    ''' over, 4 print, 5 cancel, with lOprate as the flag value. The fields of this object carry the
    ''' codes, note and amount to write, so it must be a New object filled through its properties
    ''' rather than a loaded one.
    ''' </summary>
    Public Function OverAccount(ByVal lOprate As Integer, ByVal lInvoID As Integer, Optional ByVal lOperateType As Integer = 3, Optional ByRef strOpDate As String = "1900-01-01", Optional ByVal lVoucherID As Integer = -1) As Boolean
        Dim dtOpDate As Date

        Dim strSQL As String
        Dim strTmpSet As String
        Dim strTmpCon As String
        Dim strTmpW As String
        Dim strTmpFeeIDs As String

        Dim strLogs As String
        Dim lOperaID As Integer
        Dim strOperaName As String


        strSQL = ""
        strTmpSet = ""
        strTmpCon = ""
        strTmpW = ""
        strTmpFeeIDs = ""
        strOperaName = ""

        ' A flag can only be set to a non-zero lOprate here, never back to 0.
        If lOprate = 0 Then
            OverAccount = False
            strErrorMsg = "必须选择进行的操作!"
            Exit Function

        End If

        ' Setters on a New object keep it New, so filling the fields through properties passes
        ' this check; a loaded Idle or Dirty object is refused.
        If lObjStatus <> CalvoBex.SysConst.SysObjStatusConstants.SysObj_New Then
            OverAccount = False
            strErrorMsg = "帐单对象当前状态必须为新增!"
            Exit Function
        End If

        ' An operation date within one day of 1900-01-01, or earlier, is replaced by Now;
        ' 1900-01-02 gives a difference of 1 and becomes Now, while 1900-01-03 is kept.
        dtOpDate = CDate(strOpDate)
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOpDate) <= 1 Then dtOpDate = Now

        If lInvoID <= 0 Then
            OverAccount = False
            strErrorMsg = "并票ID号不对!"
            Exit Function
        End If

        ' Each optional column is added only when its field holds a value, and each piece ends
        ' with a comma because strTmpCon follows it in the final UPDATE.
        If lAccountPayType > 0 Then
            strTmpSet = strTmpSet & "AccountPayType=" & lAccountPayType & ","
        End If

        If strCallCode <> "" Then
            strTmpSet = strTmpSet & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        End If

        If strCheckCode <> "" Then
            strTmpSet = strTmpSet & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        End If

        If strInvoiceCode <> "" Then
            strTmpSet = strTmpSet & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        End If

        If strClassNo <> "" Then
            strTmpSet = strTmpSet & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        End If

        If strSubAccountCode <> "" Then
            strTmpSet = strTmpSet & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        End If

        If strInvoiceNote <> "" Then
            ' The new note is appended to the stored note after a space instead of replacing it.
            strTmpSet = strTmpSet & "InvoiceNote=InvoiceNote + ' " & G_objService.SB_FormatSQLString(strInvoiceNote) & "',"
        End If

        Select Case lOperateType
            Case 1
                'Check
                strTmpCon = "CheckFlag=" & lOprate & ",CheckDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                ' The extra WHERE part skips rows already at flag 1, so repeating an operation
                ' with lOprate 1 updates nothing.
                strTmpW = " And CheckFlag != 1 "

            Case 2
                'Receive
                strTmpCon = "ReceiveFlag=" & lOprate & ",ReceiveDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',ReceivePersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                strTmpW = " And ReceiveFlag != 1 "

            Case 3
                'Over
                If lOprate = 1 Then
                    strTmpSet = strTmpSet & "OverFeeAmount=TotalFeeAmount,"
                Else
                    If CheckAccOverPart(lInvoID, cOverFeeAmount) = False Then
                        OverAccount = False
                        Exit Function
                    End If
                    If cOverFeeAmount > 0 Then
                        strTmpSet = strTmpSet & "OverFeeAmount=OverFeeAmount + " & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
                    End If
                End If
                strTmpCon = "OverFlag=" & lOprate & ",OverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(101) & "'"

                strTmpW = " And OverFlag != 1 "

            Case 4
                'Print
                strTmpCon = "PrintFlag=" & lOprate & ",PrintDate='" & Format(Now, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "'"

                ' Printing stamps the current time rather than the operation date.
                strTmpW = " And PrintFlag != 1 "

            Case 5
                'Cancel
                strTmpSet = "CancelNote=CancelNote + Rtrim(InvoiceCode) + '(" & Format(Now, "yyyy-MM-dd hh:mm") & "*' + '" & G_objService.LG_GetParaStr(101) & ")',"

                ' Cancelling replaced strTmpSet above, so the optional columns gathered earlier
                ' are not written; the invoice code, time and operator are appended to CancelNote
                ' and the status is set to 10.
                strTmpCon = "StatusInvoiceType=10"
                strTmpW = " And StatusInvoiceType != 10"

                ' The fee ID list is read before the cancel statements below unlink the
                ' SvcOrderFee rows.
                strTmpFeeIDs = LogGetOBLFeeIDs(lInvoID)

        End Select

        ' The invoice UPDATE and any follow-up statements run together as one batch text.
        strSQL = "Update SvcInvoice Set " & strTmpSet & strTmpCon & " Where (InvoiceID=" & lInvoID & ")" & strTmpW & vbCrLf

        If lOperateType = 5 Then
            ' Cancelling also clears the code and print mark of every account linked through
            ' SvcInvoAcc, and unlinks order fees and accounts from the invoice.
            strSQL = strSQL & "Update SvcAccount Set InvoiceCode='',PrintFlag=0,PrintDate='1900-01-01',PrintPersonNo='' Where AccountID In (Select AccountID From SvcInvoAcc Where InvoiceID=" & lInvoID & ")" & vbCrLf
            strSQL = strSQL & "Update SvcOrderFee Set InvoiceID=-1 Where InvoiceID=" & lInvoID & vbCrLf
            strSQL = strSQL & "Update SvcAccount Set InvoID=-1 Where InvoID=" & lInvoID & vbCrLf
        End If

        If lOperateType = 4 Then
            ' Printing copies the invoice code onto each SvcAccount row whose InvoID is this
            ' invoice and marks it printed with the database server's time.
            strSQL = strSQL & "Update SvcAccount Set InvoiceCode=SvcInvoice.InvoiceCode,PrintFlag=1,PrintDate=GetDate(),PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "' From SvcAccount,SvcInvoice Where SvcAccount.InvoID=SvcInvoice.InvoiceID And (SvcInvoice.InvoiceID=" & lInvoID & ")" & vbCrLf
        End If

        ' The result reflects only the batch until OverInvoAcc's result replaces it below.
        OverAccount = G_objService.DB_ExecUpdateSQL(strSQL, False)

        lOperaID = 0
        If OverAccount Then
            ' The cascade to the linked accounts runs only after the invoice update succeeds. A
            ' failing account makes the result False, and its error text is appended to strErrorMsg.
            OverAccount = OverInvoAcc(lOprate, lInvoID, lOperateType, dtOpDate)

            ' Each operation gets a log ID and a display name for the accounting log; the check,
            ' receive and over names come from DB_ConstConvert on lOprate.
            Select Case lOperateType
                Case 1
                    strOperaName = G_objService.DB_ConstConvert(False, 1, lOprate)

                    lOperaID = 200

                Case 2
                    strOperaName = G_objService.DB_ConstConvert(False, 1, lOprate)

                    lOperaID = 201

                Case 3
                    strOperaName = G_objService.DB_ConstConvert(False, 46, lOprate)

                    lOperaID = 202

                Case 4
                    strOperaName = "Print"

                    lOperaID = 203

                Case 5
                    strOperaName = "Cancel"

                    lOperaID = 204

            End Select

            ' The accounting log and the general log are written whatever OverInvoAcc returned,
            ' and the log insert's own result is ignored.
            G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lInvoID, lOperaID, strOperaName, strInvoiceCode, strCallCode, strCheckCode, strSubAccountCode, cOverFeeAmount, lAccountPayType, "", ""), False)

            strLogs = strOperaName & " InvoID=" & lInvoID.ToString
            G_objService.LG_WriteToLog(strLogs, lOrderBillID)
        End If
    End Function

    ''' <summary>
    ''' Allows a partial over only when the amount is non-zero and, by absolute value, strictly
    ''' smaller than TotalFeeAmount minus OverFeeAmount of a row whose OverFlag is not 1. The
    ''' argument named strAccID holds the invoice ID.
    ''' </summary>
    Private Function CheckAccOverPart(ByVal strAccID As Integer, ByVal cFeeAmount As Decimal) As Boolean
        Dim rs As Recordset

        If cFeeAmount = 0 Then
            CheckAccOverPart = False
            strErrorMsg = "部分销帐金额不能为零!"
            Exit Function
        End If

        rs = G_objService.DB_ExecSelectSQL("Select (TotalFeeAmount-OverFeeAmount) From SvcInvoice Where OverFlag != 1 And InvoiceID=" & strAccID, False)

        If Not rs.EOF Then
            ' For example 500 still open and 200 asked gives 300 > 0 and passes, while asking
            ' exactly 500 gives 0 and fails. The sign of the asked amount is ignored here, though
            ' OverAccount adds only positive amounts.
            If System.Math.Abs(G_objService.SB_MyVal(rs.Fields(0).Value)) - System.Convert.ToDouble(System.Math.Abs(cFeeAmount)) > 0 Then
                CheckAccOverPart = True
            Else
                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                CheckAccOverPart = False
            End If
        Else
            ' A missing row and a row already fully over both end here with the same message.
            strErrorMsg = "此帐单为已销帐或未找到!"
            CheckAccOverPart = False
        End If


    End Function

    ''' <summary>
    ''' Converts an invoice and its SvcOrderFee rows to another currency by multiplying the amounts
    ''' by the given rate; for example a total of 100 at rate 6.5 becomes 650.
    ''' </summary>
    Public Function ConvertCurrencyType(ByVal lInvoID As Integer, ByVal lFromType As CalvoBex.SysConst.SvcCurrencyTypeConstants, ByVal lToType As CalvoBex.SysConst.SvcCurrencyTypeConstants, ByVal lExchangeRate As Decimal) As Boolean
        Dim SrcSQL As String

        If lInvoID <= 0 Then
            ConvertCurrencyType = False
            Exit Function
        End If

        ' Reuses the fields in memory when they already hold this key in Idle or Dirty status;
        ' otherwise the row is loaded.
        If ((lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Dirty Or lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObj_Idle) And (lInvoiceID = lInvoID)) Then
        Else
            If LoadFromDB(lInvoID) = False Then
                ConvertCurrencyType = False
                Exit Function
            End If
        End If

        ' The currency must equal lFromType, so a second identical call on the same object fails
        ' because lCurrencyType now holds lToType.
        If lCurrencyType <> lFromType Then
            ConvertCurrencyType = False
            strErrorMsg = "源币制不对!"
            Exit Function
        End If

        ' Fields change in memory without ChangeObjStatus, so the status stays as it was.
        lCurrencyType = lToType

        cTotalFeeAmount = cTotalFeeAmount * lExchangeRate
        cOverFeeAmount = cOverFeeAmount * lExchangeRate

        ' The database multiplies its own stored values rather than receiving the results computed
        ' in memory, and both UPDATEs run in one batch.
        SrcSQL = "Update SvcInvoice Set TotalFeeAmount=" & "TotalFeeAmount*" & lExchangeRate & ",OverFeeAmount=OverFeeAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where InvoiceID=" & lInvoID & vbCrLf

        SrcSQL = SrcSQL & "Update SvcOrderFee Set UnitPrice=UnitPrice*" & lExchangeRate & ",FeeAmount=FeeAmount*" & lExchangeRate & ",PrintAmount=PrintAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where InvoiceID=" & lInvoID & vbCrLf

        ConvertCurrencyType = G_objService.DB_ExecUpdateSQL(SrcSQL, False)

    End Function

    ''' <summary>
    ''' Rewrites the fee rows of the current invoice: type 1 merges rows sharing a FeeTypeNo, type 2
    ''' merges all rows into one. It uses lInvoiceID as held in memory and does not load the
    ''' invoice.
    ''' </summary>
    Public Function CombineFee(ByVal lOperateType As Integer) As Boolean
        Dim TmpAmount As Decimal

        Dim rstemp As New Recordset
        Dim SrcSQL, tmpSQL As String

        Dim i, j As Integer
        Dim iRSCount As Integer
        Dim arrInvoFee() As SvcInvoiceFee

        If lInvoiceID <= 0 Then
            CombineFee = False
            Exit Function
        End If

        If lOperateType <= 0 Then
            CombineFee = False
            Exit Function
        End If

        SrcSQL = "Select * From SvcInvoiceFee Where InvoiceID=" & lInvoiceID & " Order By FeeTypeNo"

        ' A static cursor makes RecordCount give the real row count used to size the array; with
        ' no rows the array is empty and both modes return True.
        G_objService.DB_GetRecordSet(rstemp, SrcSQL, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)
        iRSCount = rstemp.RecordCount
        ReDim arrInvoFee(iRSCount - 1)

        For i = 0 To iRSCount - 1
            ' Only FeeTypeNo, Unit, UnitPrice, FeeAmount and CreditDebitType are copied from each
            ' row; other columns are not carried over, and MakingDate and MakingPersonNo become
            ' today and the current user.
            arrInvoFee(i) = New SvcInvoiceFee
            arrInvoFee(i).SetService(G_objService)
            arrInvoFee(i).FeeTypeNo = G_objService.SB_MyTrim(rstemp.Fields("FeeTypeNo").Value)
            arrInvoFee(i).Unit = G_objService.SB_MyVal(rstemp.Fields("Unit").Value)
            arrInvoFee(i).UnitPrice = G_objService.SB_MyVal(rstemp.Fields("UnitPrice").Value)
            arrInvoFee(i).FeeAmount = G_objService.SB_MyVal(rstemp.Fields("FeeAmount").Value)
            arrInvoFee(i).CreditDebitType = G_objService.SB_MyVal(rstemp.Fields("CreditDebitType").Value)
            arrInvoFee(i).MakingDate = Today
            arrInvoFee(i).MakingPersonNo = G_objService.LG_GetParaStr(101)

            rstemp.MoveNext()
        Next i
        rstemp.Close()

        ' All fee rows are deleted before anything is saved again, so a row whose later save fails
        ' is lost.
        tmpSQL = "Delete SvcInvoiceFee Where InvoiceID=" & lInvoiceID
        G_objService.DB_ExecSelectSQL(tmpSQL, False)

        Select Case lOperateType
            Case 1
                'Combine fees of the same name
                j = 0
                ' Rows are sorted by FeeTypeNo, so equal types sit together; j points at the first
                ' row of the current group, and each following row of that group is folded into
                ' it.
                For i = 0 To iRSCount - 2

                    If arrInvoFee(j).FeeTypeNo = arrInvoFee(i + 1).FeeTypeNo Then

                        ' The group head's amount counts as positive for credit and negative for
                        ' debit, and the next row's amount is added for credit or subtracted for
                        ' debit.
                        If arrInvoFee(i + 1).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit Then

                            If arrInvoFee(j).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit Then
                                arrInvoFee(j).FeeAmount = System.Math.Abs(arrInvoFee(j).FeeAmount) + arrInvoFee(i + 1).FeeAmount
                            Else
                                arrInvoFee(j).FeeAmount = -(System.Math.Abs(arrInvoFee(j).FeeAmount)) + arrInvoFee(i + 1).FeeAmount
                            End If
                        Else
                            If arrInvoFee(j).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit Then
                                arrInvoFee(j).FeeAmount = System.Math.Abs(arrInvoFee(j).FeeAmount) - arrInvoFee(i + 1).FeeAmount
                            Else
                                arrInvoFee(j).FeeAmount = -(System.Math.Abs(arrInvoFee(j).FeeAmount)) - arrInvoFee(i + 1).FeeAmount
                            End If
                        End If

                        ' A positive result becomes a credit; zero or negative becomes a debit of
                        ' the absolute amount. Credit 100, then debit 30, then debit 90 of one
                        ' type give 100 - 30 = 70 credit, then 70 - 90 = -20, a debit of 20.
                        If arrInvoFee(j).FeeAmount > 0 Then
                            arrInvoFee(j).FeeAmount = arrInvoFee(j).FeeAmount
                            arrInvoFee(j).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit
                        Else
                            arrInvoFee(j).FeeAmount = System.Math.Abs(arrInvoFee(j).FeeAmount)
                            arrInvoFee(j).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Debit
                        End If

                        ' FeeNote "1" marks a folded row so the save loop skips it; the head gets
                        ' Unit 1 and a UnitPrice equal to its amount.
                        arrInvoFee(i + 1).FeeNote = "1"
                        arrInvoFee(j).Unit = 1
                        arrInvoFee(j).UnitPrice = arrInvoFee(j).FeeAmount
                    Else
                        ' A different type starts a new group at the next row.
                        j = i + 1
                    End If

                Next i

                CombineFee = True
                ' Rows whose FeeNote is still empty, the group heads, are saved under this
                ' invoice; one failed save makes the result False while the other saves still run.
                For i = 0 To iRSCount - 1
                    If arrInvoFee(i).FeeNote = "" Then
                        arrInvoFee(i).InvoiceID = lInvoiceID
                        If Not arrInvoFee(i).SaveToDB() Then CombineFee = False
                    End If
                Next i

            Case 2
                'Combine all fees into one
                If iRSCount = 0 Then
                    CombineFee = True
                    Exit Select
                End If
                TmpAmount = 0
                ' The net is credits minus debits; credit 100 and debit 250 give -150.
                For i = 0 To iRSCount - 1
                    If arrInvoFee(i).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit Then
                        TmpAmount = TmpAmount + arrInvoFee(i).FeeAmount
                    Else
                        TmpAmount = TmpAmount - arrInvoFee(i).FeeAmount
                    End If
                Next

                ' The first fee object is cleared and reused as the single new row, with FeeTypeNo
                ' from system value 6005, UnitPrice holding the signed net and FeeAmount its
                ' absolute value.
                arrInvoFee(0).SetService(G_objService)
                arrInvoFee(0).ClearData()
                arrInvoFee(0).InvoiceID = lInvoiceID
                arrInvoFee(0).FeeTypeNo = G_objService.DB_GetSystemValue(6005)
                arrInvoFee(0).Unit = 1
                arrInvoFee(0).UnitPrice = TmpAmount
                arrInvoFee(0).FeeAmount = System.Math.Abs(TmpAmount)
                arrInvoFee(0).MakingDate = Today
                arrInvoFee(0).MakingPersonNo = G_objService.LG_GetParaStr(101)

                ' A net of 0 is saved as a debit.
                If TmpAmount > 0 Then
                    arrInvoFee(0).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Credit
                Else
                    arrInvoFee(0).CreditDebitType = CalvoBex.SysConst.SvcCreditDebitConstants.SvcCreditDebit_Debit
                End If

                CombineFee = arrInvoFee(0).SaveToDB()

        End Select

    End Function

    ''' <summary>
    ''' Hands an invoice operation on to each SvcAccount linked through SvcInvoAcc when the system
    ''' value for that operation is non-zero: 201 for check, 202 for receive, 200 for over, 203 for
    ''' print, 204 for cancel. Other operation types and a zero setting return True without doing
    ''' anything.
    ''' </summary>
    Private Function OverInvoAcc(ByVal lOprate As Integer, ByVal lInvoID As Integer, ByVal lOperateType As Integer, ByVal dtOpDate As Date) As Boolean
        Dim objAccount As New SvcAccount
        Dim rs As New Recordset

        Dim iOptionID As Integer
        Dim bResult As Boolean

        Select Case lOperateType
            Case 1
                iOptionID = 201

            Case 2
                iOptionID = 202

            Case 3
                iOptionID = 200

            Case 4
                iOptionID = 203

            Case 5
                iOptionID = 204

            Case Else
                Return True

        End Select

        If G_objService.DB_GetSystemValue(iOptionID) = 0 Then
            Return True
        End If


        bResult = True

        objAccount.SetService(G_objService)

        ' Account IDs come from the SvcInvoAcc link table, not from SvcAccount.InvoID.
        G_objService.DB_GetRecordSet(rs, "Select AccountID From SvcInvoAcc Where InvoiceID=" & lInvoID, CursorTypeEnum.adOpenStatic, LockTypeEnum.adLockReadOnly, -1)

        ' One SvcAccount object is reused for every account, and the codes are set again on each
        ' pass. The return value is False if any account fails. Errors from all accounts are
        ' appended to strErrorMsg.
        While Not rs.EOF

            objAccount.InvoiceCode = strInvoiceCode
            objAccount.CallCode = strCallCode
            objAccount.CheckCode = strCheckCode
            objAccount.SubAccountCode = strSubAccountCode

            ' Each account gets the same lOprate, operation type and date, the date passed as
            ' text, and voucher -1.
            If Not objAccount.OverAccount(lOprate, CInt(rs.Fields("AccountID").Value), lOperateType, CStr(dtOpDate), -1) Then
                bResult = False
                strErrorMsg = strErrorMsg & objAccount.ErrorMessage
            End If

            rs.MoveNext()

        End While
        rs.Close()

        Return bResult
    End Function

    ''' <summary>
    ''' Builds the text that Delete logs, in pipe-separated groups; it runs after the load, so it
    ''' shows the deleted row, for example starting "(Delete Invoice) -- IDs:15,7,-1|".
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLogs As String

        strLogs = "(Delete Invoice) -- IDs:" & Trim(lInvoiceID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        strLogs = strLogs & " AccountType=" & Trim(lAccountType) & "," & Trim(lCurrencyType) & "," & Trim(lCreditDebitType) & "|"
        strLogs = strLogs & " AccountCode=" & Trim(strAccountCode) & "," & Trim(strInvoiceCode) & "," & Trim(strCallCode) & "|"
        strLogs = strLogs & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        strLogs = strLogs & " Object=" & Trim(strAccountObjectNo) & "," & Trim(strObjectName) & "," & Trim(strTitleObjectNo) & "|"
        strLogs = strLogs & " Amount=" & cTotalFeeAmount & "," & cOverFeeAmount & "|"
        strLogs = strLogs & " DepNo=" & Trim(strDepartmentNo) & "," & Trim(strOverPersonNo) & "|"
        strLogs = strLogs & " OverFlag=" & lOverFlag & "," & Trim(lCheckFlag) & "," & Trim(lReceiveFlag) & "," & Trim(lPrintFlag) & "|"
        strLogs = strLogs & " OverPerson=" & strOverPersonNo & "," & Trim(strCheckPersonNo) & "," & Trim(strReceivePersonNo) & "," & Trim(strPrintPersonNo) & "|"

        Return strLogs
    End Function

    ''' <summary>
    ''' Returns the SvcOrderFee IDs linked to the invoice as one comma list after " FeeIDs: "; IDs 4
    ''' and 9 give " FeeIDs: 4,9", and no rows give " FeeIDs: " alone.
    ''' </summary>
    Private Function LogGetOBLFeeIDs(ByVal lInvoID As Integer) As String
        Dim rs As Recordset
        Dim strTmp As String

        strTmp = ""
        rs = G_objService.DB_ExecSelectSQL("Select OrderFeeID from SvcOrderFee Where InvoiceID=" & lInvoID, False)

        While Not rs.EOF
            strTmp = strTmp & rs.Fields(0).Value & ","

            rs.MoveNext()
        End While

        ' The trailing comma is cut off only when at least one ID was added.
        If strTmp <> "" Then
            strTmp = Left(strTmp, Len(strTmp) - 1)
        End If

        LogGetOBLFeeIDs = " FeeIDs: " & strTmp

    End Function

    ''' <summary>
    ''' Fills an empty AccountCode from the service's flow-number series 17; an existing code,
    ''' including one carried over by CopyFromDB, is kept, and an empty result leaves the code
    ''' empty.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strFlowNo As String

        If strAccountCode.Length = 0 Then
            strFlowNo = G_objService.FL_GenerateFlowNo(17, "")

            If strFlowNo <> "" Then

                strAccountCode = strFlowNo

            End If

        End If
    End Sub

    ''' <summary>
    ''' Sets the exchange rate before a save: CNY always gets 1; other currencies keep any rate
    ''' other than 0 or 1 and otherwise take the default rate dated on or before the shipping date,
    ''' so a stored 7.1 is kept and a stored 1 is looked up again.
    ''' </summary>
    Private Sub CheckExchRate()
        If lCurrencyType = CalvoBex.SysConst.SvcCurrencyTypeConstants.SvcCurr_CNY Then
            cUSDExchangeRate = 1
        Else
            If cUSDExchangeRate = 0 Or cUSDExchangeRate = 1 Then
                cUSDExchangeRate = modOrderBill.GetDefTsExchRateNew(G_objService, lCurrencyType, " And ExchDate<='" & Format(dtShippingDate, "yyyy-MM-dd") & "'")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies a non-empty invoice code to every SvcAccount row with this InvoID; it needs the key,
    ''' so SaveToDB calls it only after the insert or update, and its result is ignored.
    ''' </summary>
    Private Sub SubSaveInvoCodeToAccount()
        Dim strSQL As String

        If strInvoiceCode.Length > 0 And lInvoiceID > 0 Then
            strSQL = "Update SvcAccount Set InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "' Where InvoID=" & lInvoiceID

            G_objService.DB_ExecUpdateSQL(strSQL, False)
        End If
    End Sub

    Public Function MakeWMSMonthFee() As Boolean
        Dim bResult As Boolean

        Return bResult
    End Function

End Class
