' Keeps one row of the SvcOrderFee table in memory and moves it to and from the database through
' SQL strings run by G_objService. Property setters mark a loaded object as changed through
' ChangeObjStatus, and SaveToDB picks insert, update or nothing from that status; ClearData,
' LoadFromDB and CopyFromDB set the status the cycle starts from. Before writing, SaveToDB fills
' defaults and derived values from the account, fee type, order bill and session parameters. After
' a write or a delete, UpdateOther refreshes the order bill profit and the account totals. OverFee
' flags a stored fee row by its ID, and ConvertCurrency restates the loaded amount in another
' currency using the order bill's rates; SetService must be given a connected service before any
' database method runs.
Option Strict Off
Option Explicit On
Imports CalvoBex
Imports CalvoBex.SysConst

''' <summary>
''' Status drives the save. SvcObjBase means not stored yet, SvcObjNormal matches the stored row,
''' and SvcObjChanged holds unsaved edits. ChangeObjStatus leaves SvcObjWaiting alone, and SaveToDB
''' rejects it.
''' </summary>
Public Class SvcOrderFee : Inherits SysBaseCargo
    ''' <summary>
    ''' Written only by ClearData, LoadFromDB, CopyFromDB, SaveToDB, Delete, ChangeObjStatus and the
    ''' ObjStatus setter; ConvertCurrency and OverFee leave it as it is.
    ''' </summary>
    Private lObjStatus As SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Error handlers append ErrorToString to whatever text is already here. Paths that set their
    ''' own message overwrite it first, while a row that isn't found leaves earlier text in place.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Holds -1 until SaveToDB gets a key back from the insert; CopyFromDB sets it back to -1 so
    ''' that the copy is inserted as a new row.
    ''' </summary>
    Private lOrderFeeID As Integer
    ''' <summary>
    ''' A positive value ties the fee to an SvcAccount row. SetFeeWithAccount copies values from
    ''' that row, UpdateOther and OverFee recheck its totals, and LogFeeUpdate logs edits against
    ''' it. A negative value makes JPFeeCheck treat the fee as unlinked.
    ''' </summary>
    Private lAccountID As Integer
    Private lOrderBillID As Integer
    ''' <summary>
    ''' On insert, a value that isn't positive is filled first from SV_GetSubOrderBillID, then by
    ''' CheckHBillID, and last from the account row.
    ''' </summary>
    Private lHBillID As Integer
    Private strFeeObjectNo As String
    Private strFeeTypeNo As String
    Private cUnit As Decimal
    Private cUnitPrice As Decimal
    Private cFeeAmount As Decimal
    Private cNoTaxFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private lCurrencyType As Integer
    Private lAccountType As Integer
    Private strFeeNote As String
    Private lFeePayType As Integer
    Private cPrintAmount As Decimal
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private cExchangeRate As Decimal
    Private strClassNo As String
    Private strDepartmentNo As String
    Private lDistributeType As Integer
    Private lInvoiceID As Integer
    Private lVoucherID As Integer
    Private lOut1ID As Integer
    Private lOut2ID As Integer
    Private lOut3ID As Integer
    Private lOut4ID As Integer
    Private lOut5ID As Integer
    Private lFinInterfaceID As Integer
    ''' <summary>
    ''' ClearData starts it at 1000. SaveToDB passes it through CheckTaxRate before every write, and
    ''' JPFeeCheck may replace it with the fee type's value.
    ''' </summary>
    Private cTaxAmount As Decimal
    Private strPrintFeeName As String
    ''' <summary>
    ''' OverFee raises the stored column, not this field, either to FeeAmount at once or by each
    ''' partial amount.
    ''' </summary>
    Private cFeeOverAmount As Decimal
    ''' <summary>
    ''' Together with lFeeRcvFlag and lFeeChkFlag, any non-zero value blocks Delete. OverFee writes
    ''' these columns directly, and only on rows whose flag isn't already 1.
    ''' </summary>
    Private lFeeOverFlag As Integer
    Private dtFeeOverDate As Date
    Private strFeeOverPsnNo As String
    Private lFeeRcvFlag As Integer
    Private dtFeeRcvDate As Date
    Private strFeeRcvPsnNo As String
    Private lFeeChkFlag As Integer
    Private dtFeeChkDate As Date
    Private strFeeChkPsnNo As String
    Private strFeeOverCode As String
    Private strFeeInvoCode As String
    Private lUnitType As Integer 'Fee Amount : 0 - Gross Amount 1- Net Amount
    ''' <summary>
    ''' JPFeeCheck copies the current currency and amount into this field and cInitAmount on each
    ''' save while the fee has no account, so they stop following FeeAmount once an account is set.
    ''' </summary>
    Private lInitCurrType As Integer
    Private cInitAmount As Decimal
    Private lOrderProcessID As Integer
    Private lConBillID As Integer
    Private lTruckBillID As Integer
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lInMainID As Integer
    Private lTrkCarBillID As Integer
    Private lTrkCarDetailID As Integer
    ''' <summary>
    ''' Set by the setters of the amount, type, currency, rate and tax properties, and read by
    ''' LogFeeUpdate. A successful save resets it.
    ''' </summary>
    Private bContentChange As Boolean = False
    ''' <summary>
    ''' Starts in SvcObjBase with every ID at -1, so the first SaveToDB inserts.
    ''' </summary>
    Public Sub New()
        'Set default property values
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' When the service isn't connected, it returns False and keeps the old service. The department
    ''' number is filled from session parameter 100 only while it is empty; a later LoadFromDB
    ''' overwrites it with the stored value.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            SetService = True
            If strDepartmentNo = "" Then strDepartmentNo = G_objService.LG_GetParaStr(100)
        Else
            SetService = False
        End If
    End Function
    ''' <summary>
    ''' The setter stores the status as given, so a caller can force SaveToDB into an insert
    ''' (SvcObjBase) or an update (SvcObjChanged) whether or not any field was edited.
    ''' </summary>
    Public Property ObjStatus() As SysConst.SysObjStatusConstants
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysConst.SysObjStatusConstants)
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property
    Public ReadOnly Property ErrorMessage() As String
        Get
            ErrorMessage = strErrorMsg
        End Get
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one leaves ObjStatus alone. LoadFromDB, CopyFromDB, Delete
    ''' and ConvertCurrency use this key when they are called without one.
    ''' </summary>
    Public Property OrderFeeID() As Integer
        Get
            OrderFeeID = lOrderFeeID
        End Get
        Set(ByVal Value As Integer)
            lOrderFeeID = Value
        End Set
    End Property
    Public Property AccountID() As Integer
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' Zero is stored as -1, the same "none" value that ClearData uses, so the tests
            ' lAccountID > 0 and lAccountID < 0 elsewhere see a single unset value. Setting 0
            ' reads back as -1.
            If lAccountID <> Value Then
                lAccountID = Value
                If lAccountID = 0 Then lAccountID = -1
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Same zero-to-minus-one rule as AccountID. A positive value lets UpdateOther refresh
            ' the order bill profit and lets insert look up HBillID.
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                If lOrderBillID = 0 Then lOrderBillID = -1
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property HBillID() As Integer
        Get
            HBillID = lHBillID
        End Get
        Set(ByVal Value As Integer)
            ' Same zero-to-minus-one rule; insert fills a value below 1 from the order bill or the
            ' account.
            If lHBillID <> Value Then
                lHBillID = Value
                If lHBillID = 0 Then lHBillID = -1
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' On insert, the account's object number replaces this value when AccountID is positive.
    ''' </summary>
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            If strFeeObjectNo <> Value Then
                strFeeObjectNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeTypeNo() As String
        Get
            FeeTypeNo = strFeeTypeNo
        End Get
        Set(ByVal Value As String)
            ' One of the setters that also raise bContentChange, which makes LogFeeUpdate record
            ' the edit when the fee belongs to an account.
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            If cUnit <> Value Then
                cUnit = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitPrice() As Decimal
        Get
            UnitPrice = cUnitPrice
        End Get
        Set(ByVal Value As Decimal)
            If cUnitPrice <> Value Then
                cUnitPrice = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' FeeAmount can also change during a save. JPFeeCheck rounds it to whole units for currency 0
    ''' when system value 10500 is positive, and ConvertCurrency rewrites the field directly.
    ''' </summary>
    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeAmount <> Value Then
                cFeeAmount = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property NoTaxFeeAmount() As Decimal
        Get
            NoTaxFeeAmount = cNoTaxFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            If cNoTaxFeeAmount <> Value Then
                cNoTaxFeeAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CreditDebitType() As Integer
        Get
            CreditDebitType = lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Currency 0 makes JPFeeCheck set the exchange rate to 1. On insert, the account's currency
    ''' replaces this value when AccountID is positive.
    ''' </summary>
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' On insert, the account's account type replaces this value when AccountID is positive.
    ''' </summary>
    Public Property AccountType() As Integer
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' OverFee appends a non-empty note to the stored note instead of replacing it.
    ''' </summary>
    Public Property FeeNote() As String
        Get
            FeeNote = strFeeNote
        End Get
        Set(ByVal Value As String)
            If strFeeNote <> Value Then
                strFeeNote = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeePayType() As Integer
        Get
            FeePayType = lFeePayType
        End Get
        Set(ByVal Value As Integer)
            If lFeePayType <> Value Then
                lFeePayType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PrintAmount() As Decimal
        Get
            PrintAmount = cPrintAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPrintAmount <> Value Then
                cPrintAmount = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' A date on or before 1900-01-01, the ClearData value, is replaced by today when the fee is
    ''' saved.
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
    ''' <summary>
    ''' When empty, it is filled from session parameter 101 when the fee is saved.
    ''' </summary>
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
    ''' This value is not written back. Both the insert and the update put the service's current
    ''' time in LatestDate and session parameter 101 in LatestPersonNo.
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
    ''' <summary>
    ''' ConvertCurrency and JPFeeCheck write the field directly; JPFeeCheck sets it to 1 whenever
    ''' the currency is 0.
    ''' </summary>
    Public Property ExchangeRate() As Decimal
        Get
            ExchangeRate = cExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            If cExchangeRate <> Value Then
                cExchangeRate = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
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
    ''' CheckPrintFeeName fills an empty department from session parameter 100 before every save.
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
    Public Property DistributeType() As Integer
        Get
            DistributeType = lDistributeType
        End Get
        Set(ByVal Value As Integer)
            If lDistributeType <> Value Then
                lDistributeType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoiceID() As Integer
        Get
            InvoiceID = lInvoiceID
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceID <> Value Then
                lInvoiceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Delete refuses a fee whose loaded VoucherID is above 1.
    ''' </summary>
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lVoucherID <> Value Then
                lVoucherID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out1ID() As Integer
        Get
            Out1ID = lOut1ID
        End Get
        Set(ByVal Value As Integer)
            If lOut1ID <> Value Then
                lOut1ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out2ID() As Integer
        Get
            Out2ID = lOut2ID
        End Get
        Set(ByVal Value As Integer)
            If lOut2ID <> Value Then
                lOut2ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out3ID() As Integer
        Get
            Out3ID = lOut3ID
        End Get
        Set(ByVal Value As Integer)
            If lOut3ID <> Value Then
                lOut3ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out4ID() As Integer
        Get
            Out4ID = lOut4ID
        End Get
        Set(ByVal Value As Integer)
            If lOut4ID <> Value Then
                lOut4ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property Out5ID() As Integer
        Get
            Out5ID = lOut5ID
        End Get
        Set(ByVal Value As Integer)
            If lOut5ID <> Value Then
                lOut5ID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinInterfaceID() As Integer
        Get
            FinInterfaceID = lFinInterfaceID
        End Get
        Set(ByVal Value As Integer)
            If lFinInterfaceID <> Value Then
                lFinInterfaceID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' SaveToDB passes the value through CheckTaxRate, so the value written can differ from the
    ''' value set.
    ''' </summary>
    Public Property TaxAmount() As Decimal
        Get
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' When left empty, it is filled on save from the FeeTypeNameC of the fee type in FeeTypeNo.
    ''' </summary>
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
    Public Property FeeOverAmount() As Decimal
        Get
            FeeOverAmount = cFeeOverAmount
        End Get
        Set(ByVal Value As Decimal)
            If cFeeOverAmount <> Value Then
                cFeeOverAmount = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeOverFlag() As Integer
        Get
            FeeOverFlag = lFeeOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lFeeOverFlag <> Value Then
                lFeeOverFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeOverDate() As Date
        Get
            FeeOverDate = dtFeeOverDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeOverDate <> Value Then
                dtFeeOverDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeOverPsnNo() As String
        Get
            FeeOverPsnNo = strFeeOverPsnNo
        End Get
        Set(ByVal Value As String)
            If strFeeOverPsnNo <> Value Then
                strFeeOverPsnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeRcvFlag() As Integer
        Get
            FeeRcvFlag = lFeeRcvFlag
        End Get
        Set(ByVal Value As Integer)
            If lFeeRcvFlag <> Value Then
                lFeeRcvFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeRcvDate() As Date
        Get
            FeeRcvDate = dtFeeRcvDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeRcvDate <> Value Then
                dtFeeRcvDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeRcvPsnNo() As String
        Get
            FeeRcvPsnNo = strFeeRcvPsnNo
        End Get
        Set(ByVal Value As String)
            If strFeeRcvPsnNo <> Value Then
                strFeeRcvPsnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeChkFlag() As Integer
        Get
            FeeChkFlag = lFeeChkFlag
        End Get
        Set(ByVal Value As Integer)
            If lFeeChkFlag <> Value Then
                lFeeChkFlag = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeChkDate() As Date
        Get
            FeeChkDate = dtFeeChkDate
        End Get
        Set(ByVal Value As Date)
            If dtFeeChkDate <> Value Then
                dtFeeChkDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeChkPsnNo() As String
        Get
            FeeChkPsnNo = strFeeChkPsnNo
        End Get
        Set(ByVal Value As String)
            If strFeeChkPsnNo <> Value Then
                strFeeChkPsnNo = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' When non-empty, OverFee writes this code into the row it updates.
    ''' </summary>
    Public Property FeeOverCode() As String
        Get
            FeeOverCode = strFeeOverCode
        End Get
        Set(ByVal Value As String)
            If strFeeOverCode <> Value Then
                strFeeOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' When non-empty, OverFee writes this code into the row and passes it to the SysAccOverLog
    ''' entry.
    ''' </summary>
    Public Property FeeInvoCode() As String
        Get
            FeeInvoCode = strFeeInvoCode
        End Get
        Set(ByVal Value As String)
            If strFeeInvoCode <> Value Then
                strFeeInvoCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property UnitType() As Integer
        Get
            UnitType = lUnitType
        End Get
        Set(ByVal Value As Integer)
            If lUnitType <> Value Then
                lUnitType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InitCurrType() As Integer
        Get
            InitCurrType = lInitCurrType
        End Get
        Set(ByVal Value As Integer)
            If lInitCurrType <> Value Then
                lInitCurrType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' For fees without an account, JPFeeCheck overwrites this with FeeAmount on save, so a value
    ''' set here is kept only once AccountID is positive.
    ''' </summary>
    Public Property InitAmount() As Decimal
        Get
            InitAmount = cInitAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInitAmount <> Value Then
                cInitAmount = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property OrderProcessID() As Integer
        Get
            OrderProcessID = lOrderProcessID
        End Get
        Set(ByVal Value As Integer)
            If lOrderProcessID <> Value Then
                lOrderProcessID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property ConBillID() As Integer
        Get
            ConBillID = lConBillID
        End Get
        Set(ByVal Value As Integer)
            If lConBillID <> Value Then
                lConBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TruckBillID() As Integer
        Get
            TruckBillID = lTruckBillID
        End Get
        Set(ByVal Value As Integer)
            If lTruckBillID <> Value Then
                lTruckBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutMainID() As Integer
        Get
            OutMainID = lOutMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutMainID <> Value Then
                lOutMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InMainID() As Integer
        Get
            InMainID = lInMainID
        End Get
        Set(ByVal Value As Integer)
            If lInMainID <> Value Then
                lInMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarBillID() As Integer
        Get
            TrkCarBillID = lTrkCarBillID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarBillID <> Value Then
                lTrkCarBillID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property TrkCarDetailID() As Integer
        Get
            TrkCarDetailID = lTrkCarDetailID
        End Get
        Set(ByVal Value As Integer)
            If lTrkCarDetailID <> Value Then
                lTrkCarDetailID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property OutPreMainID() As Integer
        Get
            OutPreMainID = lOutPreMainID
        End Get
        Set(ByVal Value As Integer)
            If lOutPreMainID <> Value Then
                lOutPreMainID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' A negative key falls back to the current OrderFeeID; if that is also negative, it returns
    ''' False at once with the data and message untouched. Every other failure, including a missing
    ''' row, goes through ClearData, so a failed load leaves an empty object in SvcObjBase instead
    ''' of the previous data.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        LoadFromDB = False
        If lKey < 0 Then lKey = lOrderFeeID
        If lKey < 0 Then
            Exit Function
        End If
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            If LoadDataFromDB(lKey) Then
                ' LoadDataFromDB doesn't set the ID, so it is taken from the key only after a
                ' successful read.
                lOrderFeeID = lKey
                LoadFromDB = True
            Else
                GoTo ErrorHandler
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        ' A fresh load matches the stored row, so SaveToDB writes nothing until a setter runs.
        lObjStatus = SysObjStatusConstants.SvcObjNormal
        Exit Function
ErrorHandler:
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Turns a stored fee into a new unsaved one. The ID becomes -1 and the status SvcObjBase, so
    ''' the next SaveToDB inserts another row with the same values. If the object already holds that
    ''' row unchanged, the load is skipped; otherwise LoadFromDB reads it first, and a failed read
    ''' returns False with the object cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        If lKey < 0 Then lKey = lOrderFeeID
        If lKey < 0 Then
            CopyFromDB = False
        ElseIf lKey = lOrderFeeID And lObjStatus = SysObjStatusConstants.SvcObjNormal Then
            lOrderFeeID = -1
            lObjStatus = SysObjStatusConstants.SvcObjBase
            CopyFromDB = True
        Else
            If LoadFromDB(lKey) Then
                lOrderFeeID = -1
                lObjStatus = SysObjStatusConstants.SvcObjBase
                CopyFromDB = True
            Else
                CopyFromDB = False
            End If
        End If
    End Function
    ''' <summary>
    ''' SvcObjBase inserts, SvcObjChanged updates, SvcObjNormal returns True without a query, and
    ''' any other status fails. Both writes first run helpers that change fields in place, so after
    ''' a save the object can hold values different from the ones the caller set.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        Dim strSql As String
        On Error GoTo ErrorHandler

        SaveToDB = False
        If G_objService.DB_IsConnect() Then
            ' CheckTaxRate runs for every status, including SvcObjNormal, where nothing is
            ' written.
            cTaxAmount = CheckTaxRate(cTaxAmount)

            Select Case lObjStatus
                Case SysConst.SysObjStatusConstants.SvcObjBase
                    ' The lookups that fill missing IDs and account values run only on insert; an
                    ' update keeps HBillID, the object number, the currency and the account type
                    ' as they are.
                    If lHBillID < 0 And lOrderBillID > 0 Then lHBillID = G_objService.SV_GetSubOrderBillID(SysConst.SvcTabShareTypeConstants.SvcTabSourceShare, lOrderBillID, SysConst.SvcIDOrderBillConstants.SvcIDOrderFee)
                    CheckHBillID()
                    ' JPFeeCheck runs before SetFeeWithAccount, so its currency-0 rounding uses
                    ' the currency the caller set, not the account's currency.
                    JPFeeCheck()
                    SetFeeWithAccount()
                    CheckPrintFeeName()
                    strSql = GetInsertSQL()
                    ' DB_GetInsertID returns the new key. Zero or less counts as failure, and the
                    ' SQL text is added to the message.
                    lOrderFeeID = G_objService.DB_GetInsertID(strSql, False)
                    If lOrderFeeID > 0 Then
                        lObjStatus = SysObjStatusConstants.SvcObjNormal
                        bContentChange = False
                        SaveToDB = True
                        ' SaveToDB stays True whatever UpdateOther returns.
                        UpdateOther(False, lOrderFeeID)
                    Else
                        strErrorMsg = "新增数据错误!" & vbCrLf & strSql
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SvcObjChanged
                    JPFeeCheck()
                    CheckPrintFeeName()
                    strSql = GetUpdateSQL()
                    ' LogFeeUpdate must run before the update executes, because it reloads the
                    ' stored row to compare old values with new ones; after the update both would
                    ' be the same.
                    Call LogFeeUpdate()
                    If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                        lObjStatus = SysObjStatusConstants.SvcObjNormal
                        bContentChange = False
                        SaveToDB = True
                        UpdateOther(False, lOrderFeeID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo ErrorHandler
                    End If

                Case SysConst.SysObjStatusConstants.SvcObjNormal
                    SaveToDB = True
                ' SvcObjWaiting and any other value end here as an error.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo ErrorHandler
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Reloads the row by key and replaces whatever the object held, so the checks and the log use
    ''' stored values. A fee with any check, receive or over flag set, or with a VoucherID above 1,
    ''' is refused. On success the object ends cleared, in SvcObjBase.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo ErrorHandler

        If lKey < 0 Then lKey = lOrderFeeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        Delete = False

        If G_objService.DB_IsConnect() Then
            ' On failure, LoadFromDB has already cleared the object and added to the message.
            If Not LoadFromDB(lKey) Then Exit Function
            If lFeeChkFlag <> 0 Or lFeeRcvFlag <> 0 Or lFeeOverFlag <> 0 Then
                strErrorMsg = "已经费审、费签或者销账,不可删除!"
                GoTo ErrorHandler
            ElseIf lVoucherID > 1 Then
                strErrorMsg = "已经进入凭证系统，不可删除!"
                GoTo ErrorHandler
            End If
            If UpdateOther(True, lKey) Then
                lObjStatus = SysObjStatusConstants.SvcObjBase
                Delete = True
                ' GetLogString reads the fields loaded above; they are still present because
                ' ClearData runs only after this.
                G_objService.LG_WriteToLog(GetLogString, lOrderBillID)
            Else
                strErrorMsg = "删除数据错误!"
                GoTo ErrorHandler
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo ErrorHandler
        End If
        Call ClearData()
        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
        Exit Function
    End Function
    ''' <summary>
    ''' Reads every column of one row into the fields without touching lOrderFeeID or lObjStatus.
    ''' Each value passes through SB_MyVal, SB_MyTrim or DB_MyDate before it is assigned. A failed
    ''' column read goes to the handler and returns False.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        Dim adoRc As ADODB.Recordset
        On Error GoTo ErrorHandler

        adoRc = G_objService.DB_ExecSelectSQL("Select * From SvcOrderFee" _
                    & " Where OrderFeeID = " & lKey, False)

        ' A key with no row isn't treated as a runtime error: it returns False without setting a
        ' message.
        If adoRc.EOF Then
            adoRc.Close()
            LoadDataFromDB = False
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        lAccountID = G_objService.SB_MyVal(adoRc.Fields("AccountID").Value)
        lOrderBillID = G_objService.SB_MyVal(adoRc.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(adoRc.Fields("HBillID").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(adoRc.Fields("FeeObjectNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(adoRc.Fields("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(adoRc.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(adoRc.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(adoRc.Fields("FeeAmount").Value)
        cNoTaxFeeAmount = G_objService.SB_MyVal(adoRc.Fields("NoTaxFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(adoRc.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(adoRc.Fields("CurrencyType").Value)
        lAccountType = G_objService.SB_MyVal(adoRc.Fields("AccountType").Value)
        strFeeNote = G_objService.SB_MyTrim(adoRc.Fields("FeeNote").Value)
        lFeePayType = G_objService.SB_MyVal(adoRc.Fields("FeePayType").Value)
        cPrintAmount = G_objService.SB_MyVal(adoRc.Fields("PrintAmount").Value)
        dtMakingDate = G_objService.DB_MyDate(adoRc.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(adoRc.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(adoRc.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(adoRc.Fields("LatestPersonNo").Value)
        cExchangeRate = G_objService.SB_MyVal(adoRc.Fields("ExchangeRate").Value)
        strClassNo = G_objService.SB_MyTrim(adoRc.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(adoRc.Fields("DepartmentNo").Value)
        lDistributeType = G_objService.SB_MyVal(adoRc.Fields("DistributeType").Value)
        lInvoiceID = G_objService.SB_MyVal(adoRc.Fields("InvoiceID").Value)
        lVoucherID = G_objService.SB_MyVal(adoRc.Fields("VoucherID").Value)
        lOut1ID = G_objService.SB_MyVal(adoRc.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(adoRc.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(adoRc.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(adoRc.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(adoRc.Fields("Out5ID").Value)
        lFinInterfaceID = G_objService.SB_MyVal(adoRc.Fields("FinInterfaceID").Value)
        cTaxAmount = G_objService.SB_MyVal(adoRc.Fields("TaxAmount").Value)
        strPrintFeeName = G_objService.SB_MyTrim(adoRc.Fields("PrintFeeName").Value)
        cFeeOverAmount = G_objService.SB_MyVal(adoRc.Fields("FeeOverAmount").Value)
        lFeeOverFlag = G_objService.SB_MyVal(adoRc.Fields("FeeOverFlag").Value)
        dtFeeOverDate = G_objService.DB_MyDate(adoRc.Fields("FeeOverDate").Value)
        strFeeOverPsnNo = G_objService.SB_MyTrim(adoRc.Fields("FeeOverPsnNo").Value)
        lFeeRcvFlag = G_objService.SB_MyVal(adoRc.Fields("FeeRcvFlag").Value)
        dtFeeRcvDate = G_objService.DB_MyDate(adoRc.Fields("FeeRcvDate").Value)
        strFeeRcvPsnNo = G_objService.SB_MyTrim(adoRc.Fields("FeeRcvPsnNo").Value)
        lFeeChkFlag = G_objService.SB_MyVal(adoRc.Fields("FeeChkFlag").Value)
        dtFeeChkDate = G_objService.DB_MyDate(adoRc.Fields("FeeChkDate").Value)
        strFeeChkPsnNo = G_objService.SB_MyTrim(adoRc.Fields("FeeChkPsnNo").Value)
        strFeeOverCode = G_objService.SB_MyTrim(adoRc.Fields("FeeOverCode").Value)
        strFeeInvoCode = G_objService.SB_MyTrim(adoRc.Fields("FeeInvoCode").Value)
        lUnitType = G_objService.SB_MyVal(adoRc.Fields("UnitType").Value)
        lInitCurrType = G_objService.SB_MyVal(adoRc.Fields("InitCurrType").Value)
        cInitAmount = G_objService.SB_MyVal(adoRc.Fields("InitAmount").Value)
        lOrderProcessID = G_objService.SB_MyVal(adoRc.Fields("OrderProcessID").Value)
        lConBillID = G_objService.SB_MyVal(adoRc.Fields("ConBillID").Value)
        lTruckBillID = G_objService.SB_MyVal(adoRc.Fields("TruckBillID").Value)
        lOutPreMainID = G_objService.SB_MyVal(adoRc.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(adoRc.Fields("OutMainID").Value)
        lInMainID = G_objService.SB_MyVal(adoRc.Fields("InMainID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(adoRc.Fields("TrkCarBillID").Value)
        lTrkCarDetailID = G_objService.SB_MyVal(adoRc.Fields("TrkCarDetailID").Value)
        adoRc.Close()

        Exit Function
ErrorHandler:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' When an error occurs, the recordset may be unassigned or already closed, so both are
        ' checked before Close.
        If Not adoRc Is Nothing AndAlso adoRc.State <> ADODB.ObjectStateEnum.adStateClosed Then adoRc.Close()
        LoadDataFromDB = False
        Exit Function
    End Function
    ''' <summary>
    ''' Builds one UPDATE that writes every column of the row with lOrderFeeID. Strings go through
    ''' SB_FormatSQLString, three amounts through SB_MyFormatCurrency and dates as yyyy-MM-dd
    ''' HH:mm:ss; the other numbers use VB's default string conversion.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strTmp As String
        strTmp = "Update SvcOrderFee Set "
        strTmp = strTmp & "AccountID=" & lAccountID & ","
        strTmp = strTmp & "OrderBillID=" & lOrderBillID & ","
        strTmp = strTmp & "HBillID=" & lHBillID & ","
        strTmp = strTmp & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strTmp = strTmp & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strTmp = strTmp & "Unit=" & cUnit & ","
        strTmp = strTmp & "UnitPrice=" & cUnitPrice & ","
        strTmp = strTmp & "FeeAmount=" & G_objService.SB_MyFormatCurrency(cFeeAmount) & ","
        strTmp = strTmp & "NoTaxFeeAmount=" & G_objService.SB_MyFormatCurrency(cNoTaxFeeAmount) & ","
        strTmp = strTmp & "CreditDebitType=" & lCreditDebitType & ","
        strTmp = strTmp & "CurrencyType=" & lCurrencyType & ","
        strTmp = strTmp & "AccountType=" & lAccountType & ","
        strTmp = strTmp & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strTmp = strTmp & "FeePayType=" & lFeePayType & ","
        strTmp = strTmp & "PrintAmount=" & G_objService.SB_MyFormatCurrency(cPrintAmount) & ","
        strTmp = strTmp & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strTmp = strTmp & "LatestDate='" & G_objService.SB_GetTimeNow() & "',"
        strTmp = strTmp & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strTmp = strTmp & "ExchangeRate=" & cExchangeRate & ","
        strTmp = strTmp & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strTmp = strTmp & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTmp = strTmp & "VoucherID=" & lVoucherID & ","
        strTmp = strTmp & "DistributeType=" & lDistributeType & ","
        strTmp = strTmp & "InvoiceID=" & lInvoiceID & ","
        strTmp = strTmp & "Out1ID=" & lOut1ID & ","
        strTmp = strTmp & "Out2ID=" & lOut2ID & ","
        strTmp = strTmp & "Out3ID=" & lOut3ID & ","
        strTmp = strTmp & "Out4ID=" & lOut4ID & ","
        strTmp = strTmp & "Out5ID=" & lOut5ID & ","
        strTmp = strTmp & "FinInterfaceID=" & lFinInterfaceID & ","
        strTmp = strTmp & "TaxAmount=" & cTaxAmount & ","
        strTmp = strTmp & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strTmp = strTmp & "FeeOverAmount=" & cFeeOverAmount & ","
        strTmp = strTmp & "FeeOverFlag=" & lFeeOverFlag & ","
        strTmp = strTmp & "FeeOverDate='" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "FeeOverPsnNo='" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
        strTmp = strTmp & "FeeRcvFlag=" & lFeeRcvFlag & ","
        strTmp = strTmp & "FeeRcvDate='" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "FeeRcvPsnNo='" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
        strTmp = strTmp & "FeeChkFlag=" & lFeeChkFlag & ","
        strTmp = strTmp & "FeeChkDate='" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "FeeChkPsnNo='" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
        strTmp = strTmp & "FeeOverCode='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
        strTmp = strTmp & "FeeInvoCode='" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
        strTmp = strTmp & "UnitType=" & lUnitType & ","
        strTmp = strTmp & "InitCurrType=" & lInitCurrType & ","
        strTmp = strTmp & "InitAmount=" & cInitAmount & ","
        strTmp = strTmp & "OrderProcessID=" & lOrderProcessID & ","
        strTmp = strTmp & "ConBillID=" & lConBillID & ","
        strTmp = strTmp & "TruckBillID=" & lTruckBillID & ","
        strTmp = strTmp & "OutPreMainID=" & lOutPreMainID & ","
        strTmp = strTmp & "OutMainID=" & lOutMainID & ","
        strTmp = strTmp & "InMainID=" & lInMainID & ","
        strTmp = strTmp & "TrkCarBillID=" & lTrkCarBillID & ","
        ' The last column has no trailing comma before the WHERE clause, so a column added after
        ' it needs the comma moved.
        strTmp = strTmp & "TrkCarDetailID=" & lTrkCarDetailID & ""
        strTmp = strTmp & " Where OrderFeeID=" & lOrderFeeID
        GetUpdateSQL = strTmp
    End Function
    ''' <summary>
    ''' The column names and the values are two separate lists that must stay in the same order;
    ''' VoucherID comes before DepartmentNo in both. OrderFeeID is not listed, so the key comes from
    ''' the database and DB_GetInsertID reads it back.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strTmp As String
        strTmp = "Insert Into SvcOrderFee ("
        strTmp = strTmp & "AccountID,"
        strTmp = strTmp & "OrderBillID,"
        strTmp = strTmp & "HBillID,"
        strTmp = strTmp & "FeeObjectNo,"
        strTmp = strTmp & "FeeTypeNo,"
        strTmp = strTmp & "Unit,"
        strTmp = strTmp & "UnitPrice,"
        strTmp = strTmp & "FeeAmount,"
        strTmp = strTmp & "NoTaxFeeAmount,"
        strTmp = strTmp & "CreditDebitType,"
        strTmp = strTmp & "CurrencyType,"
        strTmp = strTmp & "AccountType,"
        strTmp = strTmp & "FeeNote,"
        strTmp = strTmp & "FeePayType,"
        strTmp = strTmp & "PrintAmount,"
        strTmp = strTmp & "MakingDate,"
        strTmp = strTmp & "MakingPersonNo,"
        strTmp = strTmp & "LatestDate,"
        strTmp = strTmp & "LatestPersonNo,"
        strTmp = strTmp & "ExchangeRate,"
        strTmp = strTmp & "ClassNo,"
        strTmp = strTmp & "VoucherID,"
        strTmp = strTmp & "DepartmentNo,"
        strTmp = strTmp & "DistributeType,"
        strTmp = strTmp & "InvoiceID,"
        strTmp = strTmp & "Out1ID,"
        strTmp = strTmp & "Out2ID,"
        strTmp = strTmp & "Out3ID,"
        strTmp = strTmp & "Out4ID,"
        strTmp = strTmp & "Out5ID,"
        strTmp = strTmp & "FinInterfaceID,"
        strTmp = strTmp & "TaxAmount,"
        strTmp = strTmp & "PrintFeeName,"
        strTmp = strTmp & "FeeOverAmount,"
        strTmp = strTmp & "FeeOverFlag,"
        strTmp = strTmp & "FeeOverDate,"
        strTmp = strTmp & "FeeOverPsnNo,"
        strTmp = strTmp & "FeeRcvFlag,"
        strTmp = strTmp & "FeeRcvDate,"
        strTmp = strTmp & "FeeRcvPsnNo,"
        strTmp = strTmp & "FeeChkFlag,"
        strTmp = strTmp & "FeeChkDate,"
        strTmp = strTmp & "FeeChkPsnNo,"
        strTmp = strTmp & "FeeOverCode,"
        strTmp = strTmp & "FeeInvoCode,"
        strTmp = strTmp & "UnitType,"
        strTmp = strTmp & "InitCurrType,"
        strTmp = strTmp & "InitAmount,"
        strTmp = strTmp & "OrderProcessID,"
        strTmp = strTmp & "ConBillID,"
        strTmp = strTmp & "TruckBillID,"
        strTmp = strTmp & "OutPreMainID,"
        strTmp = strTmp & "OutMainID,"
        strTmp = strTmp & "InMainID,"
        strTmp = strTmp & "TrkCarBillID,"
        strTmp = strTmp & "TrkCarDetailID"
        strTmp = strTmp & ") Values("
        strTmp = strTmp & lAccountID & ","
        strTmp = strTmp & lOrderBillID & ","
        strTmp = strTmp & lHBillID & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strTmp = strTmp & cUnit & ","
        strTmp = strTmp & cUnitPrice & ","
        strTmp = strTmp & G_objService.SB_MyFormatCurrency(cFeeAmount) & ","
        strTmp = strTmp & G_objService.SB_MyFormatCurrency(cNoTaxFeeAmount) & ","
        strTmp = strTmp & lCreditDebitType & ","
        strTmp = strTmp & lCurrencyType & ","
        strTmp = strTmp & lAccountType & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strTmp = strTmp & lFeePayType & ","
        strTmp = strTmp & G_objService.SB_MyFormatCurrency(cPrintAmount) & ","
        strTmp = strTmp & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' Like the update, the insert takes LatestDate and LatestPersonNo from the service rather
        ' than from the fields.
        strTmp = strTmp & "'" & G_objService.SB_GetTimeNow() & "',"
        strTmp = strTmp & "'" & G_objService.LG_GetParaStr(101) & "',"
        strTmp = strTmp & cExchangeRate & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strTmp = strTmp & lVoucherID & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strTmp = strTmp & lDistributeType & ","
        strTmp = strTmp & lInvoiceID & ","
        strTmp = strTmp & lOut1ID & ","
        strTmp = strTmp & lOut2ID & ","
        strTmp = strTmp & lOut3ID & ","
        strTmp = strTmp & lOut4ID & ","
        strTmp = strTmp & lOut5ID & ","
        strTmp = strTmp & lFinInterfaceID & ","
        strTmp = strTmp & cTaxAmount & ","
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strTmp = strTmp & cFeeOverAmount & ","
        strTmp = strTmp & lFeeOverFlag & ","
        strTmp = strTmp & "'" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
        strTmp = strTmp & lFeeRcvFlag & ","
        strTmp = strTmp & "'" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
        strTmp = strTmp & lFeeChkFlag & ","
        strTmp = strTmp & "'" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
        strTmp = strTmp & "'" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
        strTmp = strTmp & lUnitType & ","
        strTmp = strTmp & lInitCurrType & ","
        strTmp = strTmp & cInitAmount & ","
        strTmp = strTmp & lOrderProcessID & ","
        strTmp = strTmp & lConBillID & ","
        strTmp = strTmp & lTruckBillID & ","
        strTmp = strTmp & lOutPreMainID & ","
        strTmp = strTmp & lOutMainID & ","
        strTmp = strTmp & lInMainID & ","
        strTmp = strTmp & lTrkCarBillID & ","
        strTmp = strTmp & lTrkCarDetailID & ""
        strTmp = strTmp & ")"
        GetInsertSQL = strTmp
    End Function
    ''' <summary>
    ''' Sets each field to its empty value: IDs to -1, amounts and flags to 0, strings to empty and
    ''' dates to 1900-01-01. Status returns to SvcObjBase, so anything saved next is inserted.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SvcObjBase
        lOrderFeeID = -1   '自动增加，不用初始化
        lAccountID = -1
        lOrderBillID = -1
        lHBillID = -1
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        cNoTaxFeeAmount = 0
        lCreditDebitType = 1  '默认应收
        lCurrencyType = 0
        lAccountType = 0
        strFeeNote = ""
        lFeePayType = 0
        cPrintAmount = 0
        ' 1900-01-01 marks an unset date. CheckPrintFeeName replaces an unset making date with
        ' today, and unset over, receive and check dates are written with this value.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        cExchangeRate = 0
        strClassNo = ""
        strDepartmentNo = ""
        lDistributeType = 1  '默认按照客户
        lInvoiceID = -1
        lVoucherID = -1
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lFinInterfaceID = -1
        ' The tax field starts at 1000, not 0; JPFeeCheck likewise raises fee-type values below
        ' 1000 to 1000.
        cTaxAmount = 1000
        strPrintFeeName = ""
        cFeeOverAmount = 0
        lFeeOverFlag = 0
        dtFeeOverDate = CDate("1900-01-01")
        strFeeOverPsnNo = ""
        lFeeRcvFlag = 0
        dtFeeRcvDate = CDate("1900-01-01")
        strFeeRcvPsnNo = ""
        lFeeChkFlag = 0
        dtFeeChkDate = CDate("1900-01-01")
        strFeeChkPsnNo = ""
        strFeeOverCode = ""
        strFeeInvoCode = ""
        lUnitType = 0
        lInitCurrType = 0
        cInitAmount = 0
        lOrderProcessID = -1
        lConBillID = -1
        lTruckBillID = -1
        lOutPreMainID = -1
        lOutMainID = -1
        lInMainID = -1
        lTrkCarBillID = -1
        lTrkCarDetailID = -1
    End Sub
    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub
    ''' <summary>
    ''' Only SvcObjNormal moves, to SvcObjChanged. A new object stays SvcObjBase, so edits before
    ''' its first save still insert, and a waiting object stays waiting.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case SysObjStatusConstants.SvcObjBase
            Case SysObjStatusConstants.SvcObjChanged
            Case SysObjStatusConstants.SvcObjNormal
                lObjStatus = SysObjStatusConstants.SvcObjChanged
            Case SysObjStatusConstants.SvcObjWaiting
        End Select
    End Sub
    ''' <summary>
    ''' For a positive account ID, the account's object number, currency and account type replace
    ''' the fee's own values. OrderBillID and HBillID are filled only when they aren't positive. A
    ''' missing account row leaves everything unchanged.
    ''' </summary>
    Private Sub SetFeeWithAccount()
        Dim adoAccRc As ADODB.Recordset
        If lAccountID > 0 Then
            adoAccRc = G_objService.DB_ExecSelectSQL("Select AccountObjectNo,CurrencyType,AccountType,OrderBillID,HBillID from SvcAccount Where AccountID=" & lAccountID, False)
            If Not adoAccRc.EOF Then
                strFeeObjectNo = adoAccRc.Fields("AccountObjectNo").Value
                lCurrencyType = adoAccRc.Fields("CurrencyType").Value
                lAccountType = adoAccRc.Fields("AccountType").Value
                If lOrderBillID <= 0 Then lOrderBillID = adoAccRc.Fields("OrderBillID").Value
                If lHBillID <= 0 Then lHBillID = adoAccRc.Fields("HBillID").Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps dependent totals in step after an insert, update or delete. With bDelete set, it first
    ''' removes the fee and its FinVoucherFee rows, then recalculates the order bill profit and the
    ''' account's total fees from the IDs held in memory. A key of zero or less returns False with
    ''' no action.
    ''' </summary>
    Private Function UpdateOther(ByVal bDelete As Boolean, ByVal lKey As Integer) As Boolean
        Dim adoRc As ADODB.Recordset
        Dim strSql As String
        If lKey <= 0 Then
            UpdateOther = False
            Exit Function
        End If
        If bDelete Then
            ' Both deletes go in one batch; a failed batch returns False.
            strSql = "Delete SvcOrderFee Where OrderFeeID= " & lKey & vbCrLf
            strSql = strSql & "Delete FinVoucherFee Where OrderFeeID= " & lKey
            If Not G_objService.DB_ExecUpdateSQL(strSql, False) Then
                UpdateOther = False
                Exit Function
            End If
        End If
        ' These use the in-memory IDs, which Delete has just loaded, so the refresh targets the
        ' bill and account that the deleted fee belonged to.
        If lOrderBillID > 0 Then
            Call G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
        End If
        If lAccountID > 0 Then
            Dim objSvcAcc As New SvcAccount
            Call objSvcAcc.SetService(G_objService)
            Call objSvcAcc.CheckAccountTotalFee(lAccountID)
        End If

        adoRc = G_objService.DB_ExecSelectSQL("Select VoucherID From FinVoucherFee Where OrderFeeID=" & lKey.ToString, False)
        Do While Not adoRc.EOF

            Dim objVoucher As New FinVoucher
            Call objVoucher.SetService(G_objService)
            adoRc.MoveNext()
        Loop
        UpdateOther = True
    End Function
    ''' <summary>
    ''' Formats a one-line record of the deleted fee in pipe-separated groups: IDs, types, maker,
    ''' codes and amounts, for example "(Delete OrderFee) -- IDs:15,-1,8,9| AccountType=0,0,1| ...".
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLog As String
        strLog = "(Delete OrderFee) -- IDs:" & Trim$(lOrderFeeID) & "," & Trim$(lAccountID) & "," & Trim$(lOrderBillID) & "," & Trim$(lHBillID) & "|"
        strLog = strLog & " AccountType=" & Trim$(lAccountType) & "," & Trim$(lCurrencyType) & "," & Trim$(lCreditDebitType) & "|"
        strLog = strLog & " MakingDate=" & dtMakingDate & "," & Trim$(strMakingPersonNo) & "|"
        strLog = strLog & " Object=" & Trim$(strFeeObjectNo) & "," & Trim$(strFeeTypeNo) & "," & Trim$(strDepartmentNo) & "|"
        strLog = strLog & " Amount=" & cFeeAmount & "," & cUnitPrice & "," & cUnit & "|"
        GetLogString = strLog
    End Function
    ''' <summary>
    ''' Restates FeeAmount in currency lToCurr with order bill rates from GetOBLExchRate and keeps
    ''' the rate used in ExchangeRate. The fee is loaded first when the key differs or the object is
    ''' unsaved. The fields are written directly, so ObjStatus and bContentChange stay as they were,
    ''' and nothing is saved here.
    ''' </summary>
    Public Function ConvertCurrency(ByVal lToCurr As Integer, Optional ByVal lFeeID As Integer = -1) As Boolean
        Dim cTmpRate As Decimal
        If lFeeID < 0 Then lFeeID = lOrderFeeID
        If lOrderFeeID <> lFeeID Or lObjStatus = SysConst.SysObjStatusConstants.SvcObjBase Then
            If Not Me.LoadFromDB(lFeeID) Then
                strErrorMsg = "Load Fee Error!"
                ConvertCurrency = False
                Exit Function
            End If
        End If
        ' Same currency: the amount is kept and the rate is set to 1.
        If lToCurr = lCurrencyType Then
            cExchangeRate = 1
            ConvertCurrency = True
        Else

            If lToCurr = 0 Then
                '转成人民币时
                cTmpRate = GetOBLExchRate(lCurrencyType, lOrderBillID)
                ' For example, 100 in currency 1 with a stored rate of 7 becomes 700, and
                ' ExchangeRate becomes 7.
                cFeeAmount = cFeeAmount * cTmpRate
                cExchangeRate = cTmpRate
            Else
                ' Other targets divide by the target's own rate, so 700 at rate 7 becomes 100.
                ' A source other than currency 0 is first brought into currency 0.
                If lCurrencyType <> 0 Then cFeeAmount = cFeeAmount * GetOBLExchRate(lCurrencyType, lOrderBillID)
                ' From currency 1 to currency 3 with rates 7 and 8: 100 * 7 = 700, then 700 / 8 =
                ' 87.5, and ExchangeRate keeps 8, the target's rate. GetOBLExchRate never returns
                ' zero or less, so the divisor is always positive.
                cTmpRate = GetOBLExchRate(lToCurr, lOrderBillID)
                cFeeAmount = cFeeAmount / cTmpRate
                cExchangeRate = cTmpRate
            End If
            lCurrencyType = lToCurr
            ConvertCurrency = True
        End If
    End Function
    ''' <summary>
    ''' Returns the rate of lToCurr from the order bill's profit record: 1 reads the USD column, 2
    ''' HKD, 3 EUR and 4 JPY. Without an order bill, without a profit row, or for any other code,
    ''' or with a stored rate that is not positive, the rate comes from GetDefTsExchRateNew. A
    ''' result from that fallback that is not positive becomes 1.
    ''' </summary>
    Private Function GetOBLExchRate(ByVal lToCurr As Integer, ByVal lOBLID As Long) As Decimal
        Dim cTmpRate As Decimal
        Dim rcTmp As ADODB.Recordset
        If lOBLID > 0 Then
            ' The rates come from the profit row joined through the bill's OrderProfitID; a bill
            ' without a matching profit row returns no rows and goes to the fallback.
            rcTmp = G_objService.DBConnection.Execute("Select USDExchangeRate,HKDExchangeRate,EURExchangeRate,JPYExchangeRate From SvcOrderBill,SvcOrderProfit Where SvcOrderBill.OrderProfitID=SvcOrderProfit.OrderProfitID And SvcOrderBill.OrderBillID=" & lOBLID)
            If Not rcTmp.EOF Then
                Select Case lToCurr
                    Case 1
                        ' A stored rate of zero or less is not used; the fallback applies.
                        GetOBLExchRate = G_objService.SB_MyVal(rcTmp.Fields("USDExchangeRate").Value)
                        If GetOBLExchRate > 0 Then Exit Function
                    Case 3
                        GetOBLExchRate = G_objService.SB_MyVal(rcTmp.Fields("EURExchangeRate").Value)
                        If GetOBLExchRate > 0 Then Exit Function
                    Case 2
                        GetOBLExchRate = G_objService.SB_MyVal(rcTmp.Fields("HKDExchangeRate").Value)
                        If GetOBLExchRate > 0 Then Exit Function
                    Case 4
                        GetOBLExchRate = G_objService.SB_MyVal(rcTmp.Fields("JPYExchangeRate").Value)
                        If GetOBLExchRate > 0 Then Exit Function
                End Select
            End If
        End If

        cTmpRate = GetDefTsExchRateNew(G_objService, lToCurr, "")
        If cTmpRate > 0 Then
            GetOBLExchRate = cTmpRate
        Else
            GetOBLExchRate = 1
        End If
    End Function
    ''' <summary>
    ''' Sets the check (lOperateType 1), receive (2) or over (3) flag of stored fee lFeeID to
    ''' lOprate, with the date and session parameter 101. It writes straight to the row and takes
    ''' only FeeOverCode, FeeInvoCode and FeeNote from the object, which must still be SvcObjBase.
    ''' It returns the update's result; logs follow only on success.
    ''' </summary>
    Public Function OverFee(ByVal lOprate As Integer, ByVal lFeeID As Integer, Optional ByRef lOperateType As Integer = 3, Optional ByVal strOpDate As String = "1900-01-01", Optional ByVal lVoucherID As Integer = -1, Optional ByVal cOPFeeAmount As Decimal = 0) As Boolean
        Dim strSql As String, strSqlA As String, strSqlB As String, strSqlC As String, strSqlD As String
        Dim strLog As String
        Dim lTmpA As Integer
        Dim rc As ADODB.Recordset
        Dim blnOK As Boolean, bReturn As Boolean
        Dim dtOpDate As Date
        Dim objSysLog As SysAccOverLog
        strLog = ""
        strSql = ""
        strSqlB = ""
        strSqlC = ""
        strSqlD = ""
        If lFeeID < 1 Then
            strErrorMsg = "FeeID错误!!"
            OverFee = False
            Exit Function
        End If
        If lOprate = 0 Then
            strErrorMsg = "必须选择进行的操作!"
            OverFee = False
            Exit Function
        End If
        If lObjStatus <> SysObjStatusConstants.SvcObjBase Then
            ''This is for added fee. if from modify situation, they will save first.
            strErrorMsg = "帐单对象当前必须为新增!"
            OverFee = False
            Exit Function
        End If

        ' A date no more than one day after 1900-01-01, such as the default argument, is replaced
        ' by the current time.
        dtOpDate = CDate(strOpDate)
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOpDate) <= 1 Then dtOpDate = Now
        blnOK = True
        strSqlA = ""

        If lFeeID > 0 Then
            If strFeeOverCode <> "" Then strSqlB = strSqlB & "FeeOverCode='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
            If strFeeInvoCode <> "" Then strSqlB = strSqlB & "FeeInvoCode ='" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
            If lVoucherID > 0 Then strSqlB = strSqlB & "VoucherID=" & lVoucherID.ToString & ","
            ' The note is appended to the stored note, not put in its place.
            If strFeeNote.Length > 0 Then strSqlB = strSqlB & "FeeNote=FeeNote+'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
            Select Case lOperateType
                Case 1
                    strSqlC = "FeeChkFlag=" & lOprate & "," & _
                                "FeeChkDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'," & _
                                "FeeChkPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    ' The extra WHERE term leaves rows whose flag is already 1 untouched, so
                    ' repeating the call doesn't overwrite the stored date or person.
                    strSqlD = " And FeeChkFlag != 1 "
                Case 2
                    strSqlC = "FeeRcvFlag=" & lOprate & "," & _
                                "FeeRcvDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'," & _
                                "FeeRcvPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strSqlD = " And FeeRcvFlag != 1 "
                Case 3
                    If lOprate = 1 Then
                        ' Full write-off: the stored over amount becomes the whole fee, and
                        ' cOPFeeAmount takes the amount still open before this update, for the
                        ' logs. For example, FeeAmount 500 with 200 already written off gives 300.
                        strSqlB = strSqlB & "FeeOverAmount=FeeAmount,"
                        cOPFeeAmount = GetFeeOverAllAmount(lFeeID)
                    Else
                        ' A partial request is checked against the open amount, and
                        ' CheckFeeOverPart gives it the fee's sign through ByRef. Result 2 means
                        ' it closes the fee, so the flag becomes 1; result 1 keeps lOprate; result
                        ' 0 aborts. With 300 open, 300 gives 2, 100 gives 1 and 400 gives 0.
                        Select Case CheckFeeOverPart(lFeeID, cOPFeeAmount)
                            Case 0
                                OverFee = False
                                Exit Function
                            Case 2
                                lOprate = 1
                            Case 1
                        End Select
                        ' The amount is added to the stored column, so partial calls accumulate:
                        ' 200 and then 100 on a 500 fee leave 200 open.
                        If cOPFeeAmount <> 0 Then
                            strSqlB = strSqlB & "FeeOverAmount=FeeOverAmount + " & cOPFeeAmount.ToString & ","
                        End If
                    End If
                    strSqlC = "FeeOverFlag=" & lOprate & "," & _
                                "FeeOverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "'," & _
                                "FeeOverPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strSqlD = " And FeeOverFlag != 1 "
            End Select

            If blnOK Then
                strSql = "Update SvcOrderFee Set " & strSqlB & strSqlC & " Where (OrderFeeID=" & lFeeID & ")" & strSqlD
                If Len(strSqlA) > 0 Then strSql = strSql & vbCrLf & strSqlA
                bReturn = G_objService.DB_ExecUpdateSQL(strSql, False)
                ' For over operations, the fee's account is read back from the row rather than
                ' from the object, and its totals are rechecked whether or not the update
                ' succeeded.
                If lOperateType = 3 Then
                    Dim rcAcct As ADODB.Recordset
                    rcAcct = G_objService.DB_ExecSelectSQL("Select AccountID From SvcOrderFee Where OrderFeeID=" & lFeeID.ToString, False)
                    If Not rcAcct.EOF Then
                        If G_objService.SB_MyVal(rcAcct.Fields("AccountID").Value) > 0 Then
                            Dim objSvcAcc As New SvcAccount
                            Call objSvcAcc.SetService(G_objService)
                            Call objSvcAcc.CheckAccountTotalFee(CInt(G_objService.SB_MyVal(rcAcct.Fields("AccountID").Value)))
                        End If
                    End If
                End If
            End If
            lTmpA = 0
            If bReturn Then
                Select Case lOperateType
                    Case 1
                        strLog = "费用" & G_objService.DB_ConstConvert(False, 1, lOprate)
                        lTmpA = 1100
                    Case 2
                        strLog = "费用" & G_objService.DB_ConstConvert(False, 1, lOprate)
                        lTmpA = 1101
                    Case 3
                        strLog = "费用" & G_objService.DB_ConstConvert(False, 46, lOprate)
                        lTmpA = 1102
                        ' Only over operations also save a SysAccOverLog entry, which gets the fee
                        ' ID in its AccountID and the amount from cOPFeeAmount.
                        objSysLog = New SysAccOverLog
                        objSysLog.SetService(G_objService)
                        objSysLog.AccountID = lFeeID
                        objSysLog.VoucherID = lVoucherID
                        objSysLog.AccOverType = 1100
                        objSysLog.OPOverDate = dtOpDate
                        objSysLog.OverFee = cOPFeeAmount
                        objSysLog.OverInvoCode = strFeeInvoCode
                        objSysLog.OverCallCode = strFeeOverCode
                        objSysLog.SaveToDB()
                End Select
                ' The account log here is keyed by the fee ID, while LogFeeUpdate keys it by the
                ' account ID.
                Call G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lFeeID, lTmpA, strLog, "", "", "", "", cOPFeeAmount, 0, "", ""), False)
                ' The order bill for the general log is read from the row, because the object may
                ' hold no loaded data.
                rc = G_objService.DB_ExecSelectSQL("Select OrderBillID from SvcOrderFee where SvcOrderFee.OrderFeeID=" & lFeeID.ToString, False)
                If Not rc.EOF Then
                    strLog = "费用销账: FeeID=" & lFeeID.ToString
                    Call G_objService.LG_WriteToLog(strLog, CInt(G_objService.SB_MyVal(rc.Fields("OrderBillID").Value)))
                End If
            End If
        Else
            strErrorMsg = "帐单ID号不对!"
            bReturn = False
        End If
        OverFee = bReturn
    End Function
    ''' <summary>
    ''' Fills defaults before every insert or update: the print name from the fee type when empty,
    ''' today as the making date when it is unset, and the making person and department from session
    ''' parameters 101 and 100 when empty. A fee type that fails to load leaves the print name
    ''' empty.
    ''' </summary>
    Private Sub CheckPrintFeeName()
        If strPrintFeeName.Length = 0 Then
            If strFeeTypeNo.Length > 0 Then
                Dim objSvcClass As New MTFeeType
                Call objSvcClass.SetService(G_objService)
                If objSvcClass.LoadFromDB(strFeeTypeNo) Then strPrintFeeName = objSvcClass.FeeTypeNameC
            End If
        End If
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtMakingDate) <= 0 Then dtMakingDate = Today
        If strMakingPersonNo.Length = 0 Then strMakingPersonNo = G_objService.LG_GetParaStr(101)
        If strDepartmentNo.Length = 0 Then strDepartmentNo = G_objService.LG_GetParaStr(100)
    End Sub
    ''' <summary>
    ''' Adjusts values before every write. When system value 10500 is positive, an unlinked fee with
    ''' a fee type takes its tax from MTFeeType, and currency-0 amounts are rounded to whole units.
    ''' Regardless of that setting, unlinked fees then copy their currency and amount into the Init
    ''' fields, and currency 0 gets rate 1.
    ''' </summary>
    Private Sub JPFeeCheck()
        Dim adoTmp As ADODB.Recordset
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10500)) > 0 Then
            If lAccountID < 0 And Len(strFeeTypeNo) > 0 Then
                adoTmp = G_objService.DB_ExecSelectSQL("Select TaxAmount From MTFeeType Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'", False)
                If Not adoTmp.EOF Then
                    cTaxAmount = G_objService.SB_MyVal(adoTmp.Fields("TaxAmount").Value)
                End If
                ' This runs even when the fee type row is missing, so a tax value below 1000 is
                ' lifted either way.
                If cTaxAmount < 1000 Then cTaxAmount = 1000
            End If
            If lCurrencyType = 0 Then
                ' Math.Round on a Decimal with no mode rounds halves to even: 12.5 becomes 12 and
                ' 13.5 becomes 14.
                cFeeAmount = Math.Round(cFeeAmount, 0)
            End If
        End If
        ' This comes after the rounding, so the Init amount keeps the rounded value.
        If lAccountID < 0 Then
            lInitCurrType = lCurrencyType
            cInitAmount = cFeeAmount
        End If
        If lCurrencyType = 0 Then cExchangeRate = 1
    End Sub
    ''' <summary>
    ''' Runs only for fees tied to an account with a content change. It loads the stored row into a
    ''' second SvcOrderFee and lists each differing field as old then new, such as " Amount:100 120
    ''' Curr:0 1". Exchange rate and Init amount edits raise the flag but aren't compared, so such
    ''' an edit logs only the ID.
    ''' </summary>
    Private Sub LogFeeUpdate()
        Dim objSvcFee As SvcOrderFee
        Dim strDetail As String, strLog As String
        If lAccountID > 0 And bContentChange Then
            objSvcFee = New SvcOrderFee
            Call objSvcFee.SetService(G_objService)
            Call objSvcFee.LoadFromDB(lOrderFeeID)
            strLog = "Account Fee Change! ID=" & lOrderFeeID.ToString
            If objSvcFee.FeeAmount <> cFeeAmount Then
                strLog = strLog & " Amount:" & objSvcFee.FeeAmount & " " & cFeeAmount
            End If
            If objSvcFee.FeeTypeNo <> strFeeTypeNo Then
                strLog = strLog & " FeeType:" & objSvcFee.FeeTypeNo & " " & strFeeTypeNo
            End If
            If objSvcFee.CreditDebitType <> lCreditDebitType Then
                strLog = strLog & " CDT/DBT:" & objSvcFee.CreditDebitType & " " & lCreditDebitType
            End If
            If objSvcFee.CurrencyType <> lCurrencyType Then
                strLog = strLog & " Curr:" & objSvcFee.CurrencyType & " " & lCurrencyType
            End If
            If objSvcFee.AccountType <> lAccountType Then
                strLog = strLog & " AccType:" & objSvcFee.AccountType & " " & lAccountType
            End If
            If objSvcFee.TaxAmount <> cTaxAmount Then
                strLog = strLog & " Tax:" & objSvcFee.TaxAmount & " " & cTaxAmount
            End If
            If objSvcFee.PrintAmount <> cPrintAmount Then
                strLog = strLog & " PrtAmount:" & objSvcFee.PrintAmount & " " & cPrintAmount
            End If
            ' The text goes to the account log with code 105 and the new amount, then to the order
            ' bill's general log.
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccountID, 105, strLog, "", "", "", "", cFeeAmount, 0, "", ""), False)
            strDetail = "费用修改: AccID=" & lAccountID.ToString & " " & strLog
            Call G_objService.LG_WriteToLog(strDetail, lOrderBillID)
        End If
    End Sub
    ''' <summary>
    ''' Returns the open amount, FeeAmount minus FeeOverAmount, of a fee not yet flagged as over; a
    ''' flagged or missing fee gives 0. For example, 500 with 120 written off returns 380.
    ''' </summary>
    Private Function GetFeeOverAllAmount(ByVal lFeeID As Integer) As Decimal
        Dim rcTmp As ADODB.Recordset
        rcTmp = G_objService.DB_ExecSelectSQL("Select (FeeAmount-FeeOverAmount) From SvcOrderFee Where FeeOverFlag != 1 And OrderFeeID=" & lFeeID.ToString, False)
        If Not rcTmp.EOF Then
            GetFeeOverAllAmount = G_objService.SB_MyVal(rcTmp.Fields(0).Value)
        Else
            GetFeeOverAllAmount = 0
        End If
    End Function
    ''' <summary>
    ''' SaveToDB calls this after the SV_GetSubOrderBillID attempt, so it acts only when that
    ''' attempt left no value of 1 or more.
    ''' </summary>
    Private Sub CheckHBillID()
        If lOrderBillID > 0 And lHBillID < 1 Then
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If
    End Sub
    ''' <summary>
    ''' The ByRef cFeeAmount parameter hides the class field of the same name, so assignments here
    ''' change the caller's request, not the fee. It compares the absolute request with the absolute
    ''' open amount of a row not yet flagged: a larger open amount gives 1, an equal one gives 2,
    ''' and a smaller one gives 0 with a message.
    ''' </summary>
    Private Function CheckFeeOverPart(ByVal lFeeID As Integer, ByRef cFeeAmount As Decimal) As Integer
        Dim rcTmp As ADODB.Recordset
        Dim cTmpA As Decimal, cTmpB As Decimal, cTmpC As Decimal, cTmpD As Decimal
        CheckFeeOverPart = 0
        ' A zero request is refused before any query runs.
        If cFeeAmount = 0 Then
            strErrorMsg = "部分销帐金额不能为零!"
            CheckFeeOverPart = 0
            Exit Function
        End If

        rcTmp = G_objService.DB_ExecSelectSQL("Select FeeAmount,FeeOverAmount From SvcOrderFee Where FeeOverFlag != 1 And OrderFeeID=" & lFeeID.ToString, False)
        If Not rcTmp.EOF Then
            ' The two branches differ only in the sign given to the request. It takes the fee's
            ' sign, so adding it to FeeOverAmount moves that total toward FeeAmount.
            If G_objService.SB_MyVal(rcTmp.Fields("FeeAmount").Value) >= 0 Then
                cTmpA = Math.Abs(G_objService.SB_MyVal(rcTmp.Fields("FeeAmount").Value) - G_objService.SB_MyVal(rcTmp.Fields("FeeOverAmount").Value))
                cTmpB = Math.Abs(cFeeAmount)
                Select Case cTmpA - cTmpB
                    Case Is > 0
                        CheckFeeOverPart = 1
                    Case 0
                        CheckFeeOverPart = 2
                    Case Else
                        strErrorMsg = "销帐金额不对,费用未销帐金额必须大于准备销帐金额!"
                        CheckFeeOverPart = 0
                End Select
                ' For example, fee 500 with 200 written off and a request of -300: the open 300
                ' equals 300, the result is 2, and the request becomes 300.
                cFeeAmount = Math.Abs(cFeeAmount)
            Else
                cTmpC = Math.Abs(G_objService.SB_MyVal(rcTmp.Fields("FeeAmount").Value) - G_objService.SB_MyVal(rcTmp.Fields("FeeOverAmount").Value))
                cTmpD = Math.Abs(cFeeAmount)
                Select Case cTmpC - cTmpD
                    Case Is > 0
                        CheckFeeOverPart = 1
                    Case 0
                        CheckFeeOverPart = 2
                    Case Else
                        strErrorMsg = "销帐金额不对,费用未销帐金额必须大于准备销帐金额!"
                        CheckFeeOverPart = 0
                End Select
                ' For example, fee -500 with -200 written off and a request of 300: the open
                ' amount is |-300| = 300, the result is 2, and the request becomes -300, so
                ' FeeOverAmount reaches -500.
                cFeeAmount = -Math.Abs(cFeeAmount)
            End If
        Else
            ' Covers both an ID with no row and a fee already flagged 1.
            strErrorMsg = "此费用为已销帐或未找到!"
            CheckFeeOverPart = 0
        End If
    End Function
End Class
