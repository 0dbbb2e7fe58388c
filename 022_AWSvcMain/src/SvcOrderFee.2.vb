' Keeps one row of the SvcOrderFee table in memory and moves it to and from the database through
' G_objService, which SetService must supply before any load, save, delete, conversion or
' write-off call. Property setters move a loaded object to Modified, and SaveToDB picks its path
' from that status: New fills in defaults and inserts, Modified logs account-linked changes and
' updates, and Loaded writes nothing. After an insert, update or delete, UpdateOther refreshes the
' order bill profit and the account totals. ConvertCurrency rewrites the amount in memory using
' rates from the order bill. OverFee writes approval, sign-off or write-off flags straight to any
' fee row by id and records them in the account and system logs.
Imports CalvoBex.SysConst
''' <summary>
''' Each instance carries one fee, and a fresh instance starts from the ClearData defaults with
''' status New and id -1. Every database call goes through G_objService, which only SetService
''' assigns here.
''' </summary>
Public Class SvcOrderFee
    Inherits CalvoBex.SysBaseCargo
    ' private data
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Collects error text. LoadFromDB, SaveToDB and Delete append to it, and ConvertCurrency and
    ''' OverFee overwrite it. Nothing here resets it to empty, so ErrorMessage can hold text from
    ''' several failures in a row.
    ''' </summary>
    Private strErrorMsg As String
    ''' <summary>
    ''' Primary key of the row, with -1 meaning the object has no row yet. It is the WHERE key in
    ''' GetUpdateSQL and is never written as a column.
    ''' </summary>
    Private lOrderFeeID As Integer
    ''' <summary>
    ''' Values above 0 trigger SetFeeWithAccount on insert, the change log in LogFeeUpdate and the
    ''' account total refresh in UpdateOther. The value -1 marks a fee with no account and lets
    ''' JPFeeCheck copy the initial currency and amount.
    ''' </summary>
    Private lAccountID As Integer
    Private lOrderBillID As Integer
    ''' <summary>
    ''' On insert, a value below 1 is looked up from the order bill, first by SaveToDB and then by
    ''' CheckHBillID.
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
    ''' <summary>
    ''' 1900-01-01 serves as the empty date, and CheckPrintFeeName replaces it with today's date
    ''' before a save.
    ''' </summary>
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    ''' <summary>
    ''' Loaded from the row but never written back from here. Both SQL builders store the time from
    ''' SB_GetTimeNow instead, and LatestPersonNo is likewise replaced by service parameter 101.
    ''' </summary>
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    ''' <summary>
    ''' JPFeeCheck sets it to 1 for currency 0, and ConvertCurrency rewrites it with the rate it
    ''' used.
    ''' </summary>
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
    ''' Starts at 1000 from ClearData, and JPFeeCheck raises smaller values to 1000 for fees without
    ''' an account. SaveToDB passes it through CheckTaxRate on every call.
    ''' </summary>
    Private cTaxAmount As Decimal
    Private strPrintFeeName As String
    Private cFeeOverAmount As Decimal
    ''' <summary>
    ''' The Over, Rcv and Chk groups each hold a flag, a date and a person number, written by
    ''' OverFee for operation types 3, 2 and 1. Any non-zero flag blocks Delete.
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
    Private lUnitType As Integer
    Private lInitCurrType As Integer
    ''' <summary>
    ''' JPFeeCheck copies this from the amount, and InitCurrType from the currency, only for fees
    ''' without an account.
    ''' </summary>
    Private cInitAmount As Decimal
    Private lOrderProcessID As Integer
    Private lConBillID As Integer
    Private lTruckBillID As Integer
    Private lOutPreMainID As Integer
    Private lOutMainID As Integer
    Private lInMainID As Integer
    Private lTrkCarBillID As Integer
    ''' <summary>
    ''' bContentChange starts False and is set only by the setters of FeeTypeNo, FeeAmount,
    ''' CreditDebitType, CurrencyType, AccountType, PrintAmount, ExchangeRate, TaxAmount and
    ''' InitAmount.
    ''' </summary>
    Private lTrkCarDetailID As Integer, bContentChange As Boolean = False
    ' construction
    Public Sub New()
        ' Sets every stored field to its empty default, so the object starts New with id -1.
        ' G_objService stays unassigned until SetService is called.
        SetDefaultNew()

    End Sub

    ''' <summary>
    ''' Accepts the service only when it reports a live connection; otherwise it returns False and
    ''' leaves G_objService as it was. A new object has an empty department, so the first successful
    ''' call fills it from service parameter 100. A department that is already set or loaded is
    ''' kept.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        Dim bReturn As Boolean = objSvc.DB_IsConnect
        If bReturn Then
            G_objService = objSvc
            SetService = True
            If strDepartmentNo = "" Then strDepartmentNo = G_objService.LG_GetParaStr(100)
        Else
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Reads and writes the status with no check on transitions. A caller can force New so that
    ''' SaveToDB inserts a copy of a loaded fee, or force Loaded so that SaveToDB skips writing.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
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
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The setter assigns the key without touching the status. Pointing a Modified object at
    ''' another id makes the next SaveToDB update that row instead.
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
            ' An id of 0 is stored as -1, so the field holds either -1 or a real id. Example: with
            ' the field at -1, setting 0 passes the test (0 <> -1), stores -1 again and moves a
            ' Loaded object to Modified.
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
            ' Follows the same 0-to--1 rule as AccountID. SaveToDB, UpdateOther and
            ' ConvertCurrency use the order bill only when it is above 0.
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
            ' Follows the same rule. A value below 0 on a New object lets SaveToDB look up the
            ' house bill from the order bill.
            If lHBillID <> Value Then
                lHBillID = Value
                If lHBillID = 0 Then lHBillID = -1
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FeeObjectNo() As String
        Get
            FeeObjectNo = strFeeObjectNo
        End Get
        Set(ByVal Value As String)
            ' String setters compare with VB <>, which treats Nothing and an empty string as
            ' equal. Replacing one with the other therefore does not mark the object modified.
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
            If strFeeTypeNo <> Value Then
                strFeeTypeNo = Value
                ChangeObjStatus()
                ' bContentChange marks fields the account change log cares about. It only decides
                ' whether LogFeeUpdate writes; a successful save resets it and load does not.
                bContentChange = True
            End If
        End Set
    End Property
    Public Property Unit() As Decimal
        Get
            Unit = cUnit
        End Get
        Set(ByVal Value As Decimal)
            ' Unit and UnitPrice are stored on their own, and nothing in this class recomputes
            ' FeeAmount from them.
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
    Public Property FeeAmount() As Decimal
        Get
            FeeAmount = cFeeAmount
        End Get
        Set(ByVal Value As Decimal)
            ' Also flags the change for LogFeeUpdate, which reports the old and new amount when
            ' the fee has an account.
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
            ' Saved through SB_MyFormatCurrency like FeeAmount, but a change here does not set
            ' bContentChange.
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
    Public Property CurrencyType() As Integer
        Get
            CurrencyType = lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            ' ConvertCurrency changes this field directly and does not go through this setter.
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property AccountType() As Integer
        Get
            AccountType = lAccountType
        End Get
        Set(ByVal Value As Integer)
            ' SetFeeWithAccount overwrites this on insert when the fee has an account, so a value
            ' set here for such a fee does not reach the new row.
            If lAccountType <> Value Then
                lAccountType = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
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
    Public Property ExchangeRate() As Decimal
        Get
            ExchangeRate = cExchangeRate
        End Get
        Set(ByVal Value As Decimal)
            ' Flags a content change, but LogFeeUpdate does not compare this field. A save that
            ' only changes the rate therefore logs a note holding just the id.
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
    Public Property DepartmentNo() As String
        Get
            DepartmentNo = strDepartmentNo
        End Get
        Set(ByVal Value As String)
            ' An empty value is filled from service parameter 100, both by SetService and by
            ' CheckPrintFeeName before a save.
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
    Public Property VoucherID() As Integer
        Get
            VoucherID = lVoucherID
        End Get
        Set(ByVal Value As Integer)
            ' Delete refuses fees whose voucher id is above 1. The default -1 and the values 0 and
            ' 1 pass.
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
    Public Property TaxAmount() As Decimal
        Get
            TaxAmount = cTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            ' SaveToDB replaces this through CheckTaxRate before saving. For a fee without an
            ' account, JPFeeCheck may reload it from MTFeeType.
            If cTaxAmount <> Value Then
                cTaxAmount = Value
                ChangeObjStatus()
                bContentChange = True
            End If
        End Set
    End Property
    Public Property PrintFeeName() As String
        Get
            PrintFeeName = strPrintFeeName
        End Get
        Set(ByVal Value As String)
            ' If this is left empty, the next save fills it from the fee type's FeeTypeNameC.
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
            ' A flag set here is written by a normal save. OverFee instead writes flags straight
            ' to the row by id and also writes logs.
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


    Public Property FeeOverCode() As String
        Get
            FeeOverCode = strFeeOverCode
        End Get
        Set(ByVal Value As String)
            ' Besides being saved with the fee, this value and FeeInvoCode are what OverFee copies
            ' onto the target row when they are not empty.
            If strFeeOverCode <> Value Then
                strFeeOverCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    ' public methods
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Any runtime error jumps to L1, which clears the whole object back to New defaults.
        On Error GoTo L1
        ' A negative or omitted key means reload the current id. If that is also negative, the
        ' method returns False without touching the data or the error text.
        If lKey < 0 Then
            lKey = lOrderFeeID
        End If
        If lKey < 0 Then Return False
        Dim bReturn As Boolean = False
        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB assigns the fields directly, bypassing the setters, so reading raises
            ' no status change and does not set bContentChange.
            If LoadDataFromDB(lKey) Then
                ' The key is set here because LoadDataFromDB does not read the OrderFeeID column.
                lOrderFeeID = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
        Return bReturn
L1:
        ' A failed load leaves an empty New object with id -1 rather than the previous data.
        ' Callers such as Delete and ConvertCurrency therefore cannot fall back to what was loaded
        ' before.
        ClearData()
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Loads a fee as a template for a new one: status becomes New so the next SaveToDB inserts a
    ''' copy. If the same fee is already loaded, it is reused without a database read. The id
    ''' becomes -1 in both branches.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lOrderFeeID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lOrderFeeID And lObjStatus = SysObjStatusConstants.SysObjStatusLoaded Then
            lOrderFeeID = -1
            lObjStatus = SysObjStatusConstants.SysObjStatusNew
            Return True
        Else
            ' On failure, LoadFromDB has already cleared the object.
            If LoadFromDB(lKey) Then
                lOrderFeeID = -1
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Return True
            Else
                Return False
            End If
        End If
    End Function

    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim bReturn As Boolean
        Dim strSQL As String
        If G_objService.DB_IsConnect Then
            ' Tax passes through CheckTaxRate on every call, even when the status is Loaded and
            ' nothing is written. The in-memory TaxAmount can therefore change without a save.
            cTaxAmount = CheckTaxRate(cTaxAmount)
            Select Case lObjStatus
                Case SysObjStatusConstants.SysObjStatusNew
                    ' For a new fee with an order bill but no house bill, the id comes first from
                    ' SV_GetSubOrderBillID. CheckHBillID then tries GetMBLToHBLID if the result is
                    ' still below 1.
                    If lHBillID < 0 And lOrderBillID > 0 Then lHBillID = G_objService.SV_GetSubOrderBillID(0, lOrderBillID, CalvoBex.SysConst.SvcIDOrderBillConstants.SvcIDHBL)
                    CheckHBillID()
                    ' The order matters. JPFeeCheck tests the caller's account id before
                    ' SetFeeWithAccount copies account data. CheckPrintFeeName fills the print
                    ' name, making date, maker and department just before the SQL is built.
                    JPFeeCheck()
                    SetFeeWithAccount()
                    CheckPrintFeeName()
                    strSQL = GetInsertSQL()
                    ' The insert supplies no OrderFeeID; the new key comes back from
                    ' DB_GetInsertID, and a value of 0 or less counts as failure.
                    lOrderFeeID = G_objService.DB_GetInsertID(strSQL, False)
                    If lOrderFeeID > 0 Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        bContentChange = False
                        bReturn = True
                        ' Its result is not checked. With bDelete False and a positive key,
                        ' UpdateOther returns True.
                        UpdateOther(False, lOrderFeeID)
                    Else
                        strErrorMsg = "新增数据错误!" & vbCrLf & strSQL
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SysObjStatusModified
                    ' The update path skips SetFeeWithAccount and the house bill lookup, so
                    ' account-derived fields keep whatever values the object holds.
                    JPFeeCheck()
                    CheckPrintFeeName()
                    strSQL = GetUpdateSQL()
                    ' This must run before the update, because it reloads the stored row to
                    ' compare old values that the update would overwrite.
                    Call LogFeeUpdate()
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SysObjStatusLoaded
                        bContentChange = False
                        bReturn = True
                        UpdateOther(False, lOrderFeeID)
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A Loaded object has no pending changes, so saving writes nothing and still
                ' returns True.
                Case SysObjStatusConstants.SysObjStatusLoaded
                    bReturn = True
                ' Destroyed, or any other status, is rejected with an error message.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        Return bReturn
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        ' A negative or omitted key means the current id.
        If lKey < 0 Then lKey = lOrderFeeID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        Else
            Delete = False
        End If
        If G_objService.DB_IsConnect Then
            ' The fee is reloaded first, so the checks, UpdateOther and the log all use stored
            ' values rather than in-memory edits. A failed load returns False with the object
            ' already cleared.
            If LoadFromDB(lKey) = False Then Exit Function
            ' A fee that is checked, signed or written off (any of the three flags non-zero)
            ' cannot be deleted. In that case the object stays loaded with the stored values.
            If lFeeChkFlag <> 0 Or lFeeRcvFlag <> 0 Or lFeeOverFlag <> 0 Then
                strErrorMsg = "已经费审、费签或者销账,不可删除!"
                GoTo L1
            End If
            If lVoucherID > 1 Then
                strErrorMsg = "已经进入凭证系统，不可删除!"
                GoTo L1
            End If
            ' UpdateOther deletes the fee and its FinVoucherFee rows, then refreshes profit and
            ' account totals using the account and order bill just loaded.
            If UpdateOther(True, lKey) Then
                lObjStatus = SysObjStatusConstants.SysObjStatusNew
                Delete = True
                ' GetLogString reads the fields before ClearData runs below, so the log line holds
                ' the deleted fee's values.
                G_objService.LG_WriteToLog(GetLogString(), lOrderBillID)
            Else
                strErrorMsg = "删除数据错误!"
                GoTo L1
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' After a successful delete, the object is reset to an empty New fee with id -1.
        ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg & ErrorToString()
        Return False
    End Function
    ' private methods
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0
        Dim rcdLoad As ADODB.Recordset
        ' The integer key is concatenated into the SQL. Columns are read by name, so a column
        ' missing from the table raises an error and lands at L0.
        rcdLoad = G_objService.DB_ExecSelectSQL("Select * From SvcOrderFee Where OrderFeeID = " & lKey, False)
        ' With no row, the method closes the recordset and returns False without touching any
        ' field.
        If rcdLoad.EOF Then
            LoadDataFromDB = False
            rcdLoad.Close()
            Exit Function
        Else
            LoadDataFromDB = True
        End If
        ' Each value goes through the service's SB_MyVal, SB_MyTrim or DB_MyDate conversion,
        ' chosen to match the field's type.
        lAccountID = G_objService.SB_MyVal(rcdLoad.Fields("AccountID").Value)
        lOrderBillID = G_objService.SB_MyVal(rcdLoad.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rcdLoad.Fields("HBillID").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(rcdLoad.Fields("FeeObjectNo").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rcdLoad.Fields("FeeTypeNo").Value)
        cUnit = G_objService.SB_MyVal(rcdLoad.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(rcdLoad.Fields("UnitPrice").Value)
        cFeeAmount = G_objService.SB_MyVal(rcdLoad.Fields("FeeAmount").Value)
        cNoTaxFeeAmount = G_objService.SB_MyVal(rcdLoad.Fields("NoTaxFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rcdLoad.Fields("CreditDebitType").Value)
        lCurrencyType = G_objService.SB_MyVal(rcdLoad.Fields("CurrencyType").Value)
        lAccountType = G_objService.SB_MyVal(rcdLoad.Fields("AccountType").Value)
        strFeeNote = G_objService.SB_MyTrim(rcdLoad.Fields("FeeNote").Value)
        lFeePayType = G_objService.SB_MyVal(rcdLoad.Fields("FeePayType").Value)
        cPrintAmount = G_objService.SB_MyVal(rcdLoad.Fields("PrintAmount").Value)
        dtMakingDate = G_objService.DB_MyDate(rcdLoad.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rcdLoad.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rcdLoad.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rcdLoad.Fields("LatestPersonNo").Value)
        cExchangeRate = G_objService.SB_MyVal(rcdLoad.Fields("ExchangeRate").Value)
        strClassNo = G_objService.SB_MyTrim(rcdLoad.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rcdLoad.Fields("DepartmentNo").Value)
        lDistributeType = G_objService.SB_MyVal(rcdLoad.Fields("DistributeType").Value)
        lInvoiceID = G_objService.SB_MyVal(rcdLoad.Fields("InvoiceID").Value)
        lVoucherID = G_objService.SB_MyVal(rcdLoad.Fields("VoucherID").Value)
        lOut1ID = G_objService.SB_MyVal(rcdLoad.Fields("Out1ID").Value)
        lOut2ID = G_objService.SB_MyVal(rcdLoad.Fields("Out2ID").Value)
        lOut3ID = G_objService.SB_MyVal(rcdLoad.Fields("Out3ID").Value)
        lOut4ID = G_objService.SB_MyVal(rcdLoad.Fields("Out4ID").Value)
        lOut5ID = G_objService.SB_MyVal(rcdLoad.Fields("Out5ID").Value)
        lFinInterfaceID = G_objService.SB_MyVal(rcdLoad.Fields("FinInterfaceID").Value)
        cTaxAmount = G_objService.SB_MyVal(rcdLoad.Fields("TaxAmount").Value)
        strPrintFeeName = G_objService.SB_MyTrim(rcdLoad.Fields("PrintFeeName").Value)
        cFeeOverAmount = G_objService.SB_MyVal(rcdLoad.Fields("FeeOverAmount").Value)
        lFeeOverFlag = G_objService.SB_MyVal(rcdLoad.Fields("FeeOverFlag").Value)
        dtFeeOverDate = G_objService.DB_MyDate(rcdLoad.Fields("FeeOverDate").Value)
        strFeeOverPsnNo = G_objService.SB_MyTrim(rcdLoad.Fields("FeeOverPsnNo").Value)
        lFeeRcvFlag = G_objService.SB_MyVal(rcdLoad.Fields("FeeRcvFlag").Value)
        dtFeeRcvDate = G_objService.DB_MyDate(rcdLoad.Fields("FeeRcvDate").Value)
        strFeeRcvPsnNo = G_objService.SB_MyTrim(rcdLoad.Fields("FeeRcvPsnNo").Value)
        lFeeChkFlag = G_objService.SB_MyVal(rcdLoad.Fields("FeeChkFlag").Value)
        dtFeeChkDate = G_objService.DB_MyDate(rcdLoad.Fields("FeeChkDate").Value)
        strFeeChkPsnNo = G_objService.SB_MyTrim(rcdLoad.Fields("FeeChkPsnNo").Value)
        strFeeOverCode = G_objService.SB_MyTrim(rcdLoad.Fields("FeeOverCode").Value)
        strFeeInvoCode = G_objService.SB_MyTrim(rcdLoad.Fields("FeeInvoCode").Value)
        lUnitType = G_objService.SB_MyVal(rcdLoad.Fields("UnitType").Value)
        lInitCurrType = G_objService.SB_MyVal(rcdLoad.Fields("InitCurrType").Value)
        cInitAmount = G_objService.SB_MyVal(rcdLoad.Fields("InitAmount").Value)
        lOrderProcessID = G_objService.SB_MyVal(rcdLoad.Fields("OrderProcessID").Value)
        lConBillID = G_objService.SB_MyVal(rcdLoad.Fields("ConBillID").Value)
        lTruckBillID = G_objService.SB_MyVal(rcdLoad.Fields("TruckBillID").Value)
        lOutPreMainID = G_objService.SB_MyVal(rcdLoad.Fields("OutPreMainID").Value)
        lOutMainID = G_objService.SB_MyVal(rcdLoad.Fields("OutMainID").Value)
        lInMainID = G_objService.SB_MyVal(rcdLoad.Fields("InMainID").Value)
        lTrkCarBillID = G_objService.SB_MyVal(rcdLoad.Fields("TrkCarBillID").Value)
        lTrkCarDetailID = G_objService.SB_MyVal(rcdLoad.Fields("TrkCarDetailID").Value)
        rcdLoad.Close()
        Exit Function
L0:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only if it was assigned and is still open.
        If Not rcdLoad Is Nothing AndAlso rcdLoad.State <> ADODB.ObjectStateEnum.adStateClosed Then rcdLoad.Close()
        Return False
    End Function

    ''' <summary>
    ''' Builds one statement that writes every column except OrderFeeID, which is the WHERE key. Any
    ''' field changed in memory is saved, including fields whose setters do not flag a content
    ''' change.
    ''' </summary>
    Private Function GetUpdateSQL() As String
        Dim strSQL As String
        strSQL = "Update SvcOrderFee Set "
        strSQL = strSQL & "AccountID=" & lAccountID & ","
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & "FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & "Unit=" & cUnit & ","
        strSQL = strSQL & "UnitPrice=" & cUnitPrice & ","
        ' The three money columns FeeAmount, NoTaxFeeAmount and PrintAmount go through
        ' SB_MyFormatCurrency after CDbl. Other decimals such as Unit, TaxAmount and ExchangeRate
        ' are concatenated directly.
        strSQL = strSQL & "FeeAmount=" & G_objService.SB_MyFormatCurrency(CDbl(cFeeAmount)) & ","
        strSQL = strSQL & "NoTaxFeeAmount=" & G_objService.SB_MyFormatCurrency(CDbl(cNoTaxFeeAmount)) & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "AccountType=" & lAccountType & ","
        strSQL = strSQL & "FeeNote='" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & "FeePayType=" & lFeePayType & ","
        strSQL = strSQL & "PrintAmount=" & G_objService.SB_MyFormatCurrency(CDbl(cPrintAmount)) & ","
        ' Dates use yyyy-MM-dd HH:mm:ss, so the 1900-01-01 default is written as 1900-01-01
        ' 00:00:00.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & "ExchangeRate=" & cExchangeRate & ","
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "VoucherID=" & lVoucherID & ","
        strSQL = strSQL & "DistributeType=" & lDistributeType & ","
        strSQL = strSQL & "InvoiceID=" & lInvoiceID & ","
        strSQL = strSQL & "Out1ID=" & lOut1ID & ","
        strSQL = strSQL & "Out2ID=" & lOut2ID & ","
        strSQL = strSQL & "Out3ID=" & lOut3ID & ","
        strSQL = strSQL & "Out4ID=" & lOut4ID & ","
        strSQL = strSQL & "Out5ID=" & lOut5ID & ","
        strSQL = strSQL & "FinInterfaceID=" & lFinInterfaceID & ","
        strSQL = strSQL & "TaxAmount=" & cTaxAmount & ","
        strSQL = strSQL & "PrintFeeName='" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & "FeeOverAmount=" & cFeeOverAmount & ","
        strSQL = strSQL & "FeeOverFlag=" & lFeeOverFlag & ","
        strSQL = strSQL & "FeeOverDate='" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeOverPsnNo='" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
        strSQL = strSQL & "FeeRcvFlag=" & lFeeRcvFlag & ","
        strSQL = strSQL & "FeeRcvDate='" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeRcvPsnNo='" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
        strSQL = strSQL & "FeeChkFlag=" & lFeeChkFlag & ","
        strSQL = strSQL & "FeeChkDate='" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FeeChkPsnNo='" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
        strSQL = strSQL & "FeeOverCode='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
        strSQL = strSQL & "FeeInvoCode='" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
        strSQL = strSQL & "UnitType=" & lUnitType & ","
        strSQL = strSQL & "InitCurrType=" & lInitCurrType & ","
        strSQL = strSQL & "InitAmount=" & cInitAmount & ","
        strSQL = strSQL & "OrderProcessID=" & lOrderProcessID & ","
        strSQL = strSQL & "ConBillID=" & lConBillID & ","
        strSQL = strSQL & "TruckBillID=" & lTruckBillID & ","
        strSQL = strSQL & "OutPreMainID=" & lOutPreMainID & ","
        strSQL = strSQL & "OutMainID=" & lOutMainID & ","
        strSQL = strSQL & "InMainID=" & lInMainID & ","
        strSQL = strSQL & "TrkCarBillID=" & lTrkCarBillID & ","
        ' The last column has no trailing comma. A column added here needs a comma on the line
        ' before it and a matching change in GetInsertSQL and LoadDataFromDB.
        strSQL = strSQL & "TrkCarDetailID=" & lTrkCarDetailID & ""
        strSQL = strSQL & " Where OrderFeeID=" & lOrderFeeID
        Return strSQL
    End Function

    ''' <summary>
    ''' The column list and the value list must stay in the same order. VoucherID sits before
    ''' DepartmentNo in both lists, unlike GetUpdateSQL, which pairs each value with its name.
    ''' </summary>
    Private Function GetInsertSQL() As String
        Dim strSQL As String
        strSQL = "Insert Into SvcOrderFee ("
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "FeeObjectNo,"
        strSQL = strSQL & "FeeTypeNo,"
        strSQL = strSQL & "Unit,"
        strSQL = strSQL & "UnitPrice,"
        strSQL = strSQL & "FeeAmount,"
        strSQL = strSQL & "NoTaxFeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "AccountType,"
        strSQL = strSQL & "FeeNote,"
        strSQL = strSQL & "FeePayType,"
        strSQL = strSQL & "PrintAmount,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"
        strSQL = strSQL & "ExchangeRate,"
        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "VoucherID,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "DistributeType,"
        strSQL = strSQL & "InvoiceID,"
        strSQL = strSQL & "Out1ID,"
        strSQL = strSQL & "Out2ID,"
        strSQL = strSQL & "Out3ID,"
        strSQL = strSQL & "Out4ID,"
        strSQL = strSQL & "Out5ID,"
        strSQL = strSQL & "FinInterfaceID,"
        strSQL = strSQL & "TaxAmount,"
        strSQL = strSQL & "PrintFeeName,"
        strSQL = strSQL & "FeeOverAmount,"
        strSQL = strSQL & "FeeOverFlag,"
        strSQL = strSQL & "FeeOverDate,"
        strSQL = strSQL & "FeeOverPsnNo,"
        strSQL = strSQL & "FeeRcvFlag,"
        strSQL = strSQL & "FeeRcvDate,"
        strSQL = strSQL & "FeeRcvPsnNo,"
        strSQL = strSQL & "FeeChkFlag,"
        strSQL = strSQL & "FeeChkDate,"
        strSQL = strSQL & "FeeChkPsnNo,"
        strSQL = strSQL & "FeeOverCode,"
        strSQL = strSQL & "FeeInvoCode,"
        strSQL = strSQL & "UnitType,"
        strSQL = strSQL & "InitCurrType,"
        strSQL = strSQL & "InitAmount,"
        strSQL = strSQL & "OrderProcessID,"
        strSQL = strSQL & "ConBillID,"
        strSQL = strSQL & "TruckBillID,"
        strSQL = strSQL & "OutPreMainID,"
        strSQL = strSQL & "OutMainID,"
        strSQL = strSQL & "InMainID,"
        strSQL = strSQL & "TrkCarBillID,"
        strSQL = strSQL & "TrkCarDetailID"
        ' From here on, each value line matches the column line at the same position above.
        strSQL = strSQL & ") Values("
        strSQL = strSQL & lAccountID & ","
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & G_objService.SB_MyFormatCurrency(CDbl(cFeeAmount)) & ","
        strSQL = strSQL & G_objService.SB_MyFormatCurrency(CDbl(cNoTaxFeeAmount)) & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
        strSQL = strSQL & lFeePayType & ","
        strSQL = strSQL & G_objService.SB_MyFormatCurrency(CDbl(cPrintAmount)) & ","
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' As in the update, LatestDate and LatestPersonNo come from the service time and parameter
        ' 101, not from the fields.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & cExchangeRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & lVoucherID & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & lDistributeType & ","
        strSQL = strSQL & lInvoiceID & ","
        strSQL = strSQL & lOut1ID & ","
        strSQL = strSQL & lOut2ID & ","
        strSQL = strSQL & lOut3ID & ","
        strSQL = strSQL & lOut4ID & ","
        strSQL = strSQL & lOut5ID & ","
        strSQL = strSQL & lFinInterfaceID & ","
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintFeeName) & "',"
        strSQL = strSQL & cFeeOverAmount & ","
        strSQL = strSQL & lFeeOverFlag & ","
        strSQL = strSQL & "'" & Format(dtFeeOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeOverPsnNo) & "',"
        strSQL = strSQL & lFeeRcvFlag & ","
        strSQL = strSQL & "'" & Format(dtFeeRcvDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeRcvPsnNo) & "',"
        strSQL = strSQL & lFeeChkFlag & ","
        strSQL = strSQL & "'" & Format(dtFeeChkDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeChkPsnNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & lInitCurrType & ","
        strSQL = strSQL & cInitAmount & ","
        strSQL = strSQL & lOrderProcessID & ","
        strSQL = strSQL & lConBillID & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lOutPreMainID & ","
        strSQL = strSQL & lOutMainID & ","
        strSQL = strSQL & lInMainID & ","
        strSQL = strSQL & lTrkCarBillID & ","
        strSQL = strSQL & lTrkCarDetailID & ""
        strSQL = strSQL & ")"
        Return strSQL
    End Function

    ''' <summary>
    ''' Resets every stored field to the empty-fee defaults and the status to New. It is public so
    ''' callers can reuse an object for a new fee. It leaves strErrorMsg, bContentChange and
    ''' G_objService as they are.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        lObjStatus = SysObjStatusConstants.SysObjStatusNew
        lOrderFeeID = -1
        lAccountID = -1
        lOrderBillID = -1
        lHBillID = -1
        strFeeObjectNo = ""
        strFeeTypeNo = ""
        cUnit = 0
        cUnitPrice = 0
        cFeeAmount = 0
        cNoTaxFeeAmount = 0
        ' CreditDebitType and DistributeType default to 1, not 0.
        lCreditDebitType = 1
        lCurrencyType = 0
        lAccountType = 0
        strFeeNote = ""
        lFeePayType = 0
        cPrintAmount = 0
        ' The string literal converts to a Date. 1900-01-01 is the empty value that
        ' CheckPrintFeeName tests MakingDate against.
        dtMakingDate = "1900-01-01"
        strMakingPersonNo = ""
        dtLatestDate = "1900-01-01"
        strLatestPersonNo = ""
        cExchangeRate = 0
        strClassNo = ""
        strDepartmentNo = ""
        lDistributeType = 1
        lInvoiceID = -1
        lVoucherID = -1
        lOut1ID = -1
        lOut2ID = -1
        lOut3ID = -1
        lOut4ID = -1
        lOut5ID = -1
        lFinInterfaceID = -1
        ' 1000 is the same floor that JPFeeCheck enforces.
        cTaxAmount = 1000
        strPrintFeeName = ""
        cFeeOverAmount = 0
        lFeeOverFlag = 0
        dtFeeOverDate = "1900-01-01"
        strFeeOverPsnNo = ""
        lFeeRcvFlag = 0
        dtFeeRcvDate = "1900-01-01"
        strFeeRcvPsnNo = ""
        lFeeChkFlag = 0
        dtFeeChkDate = "1900-01-01"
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
        ClearData()
    End Sub

    ''' <summary>
    ''' Only Loaded moves to Modified. New stays New, so edits to an unsaved fee still lead to an
    ''' insert. Modified stays Modified, and Destroyed stays Destroyed, which SaveToDB then rejects.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusNew
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusLoaded
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusModified
            Case CalvoBex.SysConst.SysObjStatusConstants.SysObjStatusDestroyed
        End Select
    End Sub

    ''' <summary>
    ''' Called only on insert. When the fee has an account, the object number, currency and account
    ''' type are overwritten from SvcAccount with values taken straight from the recordset.
    ''' </summary>
    Private Sub SetFeeWithAccount()
        Dim rcdLoad As ADODB.Recordset
        If lAccountID > 0 Then
            rcdLoad = G_objService.DB_ExecSelectSQL("Select AccountObjectNo,CurrencyType,AccountType,OrderBillID,HBillID from SvcAccount Where AccountID=" & lAccountID, False)
            If Not rcdLoad.EOF Then
                strFeeObjectNo = rcdLoad.Fields("AccountObjectNo").Value
                lCurrencyType = rcdLoad.Fields("CurrencyType").Value
                lAccountType = rcdLoad.Fields("AccountType").Value
                ' Order bill and house bill come from the account only when they are not already
                ' above 0. Example: with OrderBillID 55 set and the account pointing to 60, the
                ' fee keeps 55; with -1, it takes 60.
                If lOrderBillID <= 0 Then lOrderBillID = rcdLoad.Fields("OrderBillID").Value
                If lHBillID <= 0 Then lHBillID = rcdLoad.Fields("HBillID").Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes data that depends on a fee: order bill profit and account totals. With bDelete, it
    ''' first deletes the fee and its FinVoucherFee rows. It reads lOrderBillID and lAccountID from
    ''' this object, so they must hold the fee's values. A key of 0 or less, or a failed delete,
    ''' returns False; otherwise it returns True.
    ''' </summary>
    Private Function UpdateOther(ByVal bDelete As Boolean, ByVal lKey As Integer) As Boolean
        If lKey <= 0 Then Return False
        Dim strSQL As String
        If bDelete Then
            ' Both deletes go in one batch, separated by a line break, through a single
            ' DB_ExecUpdateSQL call.
            strSQL = "Delete SvcOrderFee Where OrderFeeID= " & lKey & vbCrLf
            strSQL = strSQL & "Delete FinVoucherFee Where OrderFeeID= " & lKey
            ' When the delete batch fails, neither profit nor totals are refreshed.
            If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then Return False
        End If
        If lOrderBillID > 0 Then G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
        If lAccountID > 0 Then
            ' A separate SvcAccount object, sharing G_objService, recalculates the totals for the
            ' fee's account.
            Dim objFeeAcc As New SvcAccount
            objFeeAcc.SetService(G_objService)
            objFeeAcc.CheckAccountTotalFee(lAccountID)
        End If
        Dim rcdLoad As ADODB.Recordset, objFeeVoucher As FinVoucher
        rcdLoad = G_objService.DB_ExecSelectSQL("Select VoucherID From FinVoucherFee Where OrderFeeID=" & lKey.ToString, False)
        Do Until rcdLoad.EOF
            objFeeVoucher = New FinVoucher
            objFeeVoucher.SetService(G_objService)
            rcdLoad.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Builds the delete log line from the current fields: pipe-separated groups of ids, types,
    ''' maker, object and amounts. Example: fee 5 on account 7, order bill 9 and house bill -1
    ''' starts with (Delete OrderFee) -- IDs:5,7,9,-1|.
    ''' </summary>
    Private Function GetLogString() As String
        GetLogString = "(Delete OrderFee) -- IDs:" & Trim(lOrderFeeID) & "," & Trim(lAccountID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|"
        GetLogString = GetLogString & " AccountType=" & Trim(lAccountType) & "," & Trim(lCurrencyType) & "," & Trim(lCreditDebitType) & "|"
        GetLogString = GetLogString & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|"
        GetLogString = GetLogString & " Object=" & Trim(strFeeObjectNo) & "," & Trim(strFeeTypeNo) & "," & Trim(strDepartmentNo) & "|"
        GetLogString = GetLogString & " Amount=" & cFeeAmount & "," & cUnitPrice & "," & cUnit & "|"
    End Function

    ''' <summary>
    ''' Converts the in-memory amount to lToCurr using the order bill's rates. Currency 0 is the
    ''' base, and each rate is base units per one unit of the other currency. Converting to 0
    ''' multiplies by the source rate; converting to another currency first converts to 0 and then
    ''' divides by the target rate.
    ''' Example: 100 in currency 1 at rate 7 becomes 700 in currency 0, and 700 in currency 0
    ''' becomes 100 in currency 1. Nothing is saved here.
    ''' </summary>
    Public Function ConvertCurrency(ByVal lToCurr As Integer, Optional ByVal lFeeID As Integer = -1) As Boolean
        Dim cRate As Decimal
        If lFeeID < 0 Then lFeeID = lOrderFeeID
        ' Reloads unless the object already holds this fee and is not New. A Modified object with
        ' the same id is converted from its in-memory values.
        If Not (lOrderFeeID = lFeeID And Not lObjStatus = SysObjStatusConstants.SysObjStatusNew) Then
            If Not LoadFromDB(lFeeID) Then
                strErrorMsg = "Load Fee Error!"
                Return False
            End If
        End If
        ' When the currency is unchanged, only the rate is set to 1 and the amount stays as it is.
        If lToCurr = lCurrencyType Then
            cExchangeRate = 1
            Return True
        End If
        If lToCurr = 0 Then
            cRate = GetOBLExchRate(lCurrencyType, lOrderBillID)
            cFeeAmount = cFeeAmount * cRate
            cExchangeRate = cRate
        Else
            ' Example: 100 in currency 1 (rate 7) to currency 2 (rate 0.875) becomes 100 × 7 =
            ' 700, then 700 / 0.875 = 800, and ExchangeRate becomes 0.875. GetOBLExchRate never
            ' returns 0 or less, so the division cannot be by zero.
            cRate = GetOBLExchRate(lToCurr, lOrderBillID)
            If lCurrencyType <> 0 Then cFeeAmount = cFeeAmount * GetOBLExchRate(lCurrencyType, lOrderBillID)
            cFeeAmount = cFeeAmount / cRate
            cExchangeRate = cRate
        End If
        ' The fields are set directly, so the status does not move to Modified. After a load,
        ' SaveToDB writes these values only if the status is changed by other means.
        lCurrencyType = lToCurr
        Return True
    End Function

    ''' <summary>
    ''' Reads the rate for currency codes 1 USD, 2 HKD, 3 EUR and 4 JPY from the profit record
    ''' linked to the order bill. With no order bill, no linked row, or any other code, it falls
    ''' back to GetDefTsExchRateNew, and a fallback rate of zero or less becomes 1. A rate of zero
    ''' or less taken from the order bill is not used, and the fallback applies.
    ''' </summary>
    Private Function GetOBLExchRate(ByVal lToCurr As Integer, ByVal lOBLID As Long) As Decimal
        If lOBLID > 0 Then
            Dim rcdLoad As ADODB.Recordset
            ' Runs straight on DBConnection rather than DB_ExecSelectSQL, joining the order bill
            ' to its profit record, and reads only the first row.
            rcdLoad = G_objService.DBConnection.Execute("Select USDExchangeRate,HKDExchangeRate,EURExchangeRate,JPYExchangeRate From SvcOrderBill,SvcOrderProfit Where SvcOrderBill.OrderProfitID=SvcOrderProfit.OrderProfitID And SvcOrderBill.OrderBillID=" & lOBLID)
            If Not rcdLoad.EOF Then
                Dim cOBLRate As Decimal = 0
                Select Case lToCurr
                    Case 1
                        cOBLRate = G_objService.SB_MyVal(rcdLoad.Fields("USDExchangeRate").Value)
                    Case 3
                        cOBLRate = G_objService.SB_MyVal(rcdLoad.Fields("EURExchangeRate").Value)
                    Case 2
                        cOBLRate = G_objService.SB_MyVal(rcdLoad.Fields("HKDExchangeRate").Value)
                    Case 4
                        cOBLRate = G_objService.SB_MyVal(rcdLoad.Fields("JPYExchangeRate").Value)
                End Select
                If cOBLRate > 0 Then Return cOBLRate
            End If
        End If
        Dim cRate As Decimal
        cRate = GetDefTsExchRateNew(G_objService, lToCurr, "")
        If cRate > 0 Then
            Return cRate
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Applies one operation to fee row lFeeID in the database, not to the loaded fee. lOperateType
    ''' picks the flag group, and lOprate is the flag value written. This object only supplies
    ''' optional extras from its FeeOverCode, FeeInvoCode and FeeNote fields. Inside this method,
    ''' the parameter lVoucherID hides the field of the same name.
    ''' </summary>
    Public Function OverFee(ByVal lOprate As Integer, _
                            ByVal lFeeID As Integer, _
                            Optional ByRef lOperateType As Integer = 3, _
                            Optional ByVal strOpDate As String = "1900-01-01", _
                            Optional ByVal lVoucherID As Integer = -1, _
                            Optional ByVal cOPFeeAmount As Decimal = 0) As Boolean
        'lOperateType 1=审批，2=签收，3=销帐
        Dim strSQL As String = "", strSet As String = "", strSet2 As String = ""
        Dim strOK As String = "", strAuto As String = ""
        Dim lVFLID As Integer, bReturn As Boolean
        Dim dtOP As Date
        Dim rcdLoad As ADODB.Recordset
        Dim strErrorMsg1 As String
        If lFeeID < 1 Then
            strErrorMsg = "FeeID错误!!"
            Return False
        End If
        If lOprate = 0 Then
            strErrorMsg = "必须选择进行的操作!"
            Return False
        End If
        ' Requiring New means the object acts as a carrier for the extras above, not as a loaded
        ' fee.
        If lObjStatus <> SysObjStatusConstants.SysObjStatusNew Then
            strErrorMsg = "帐单对象当前必须为新增!"
            Return False
        End If
        ' CDate raises an exception for text it cannot parse, and this method has no handler. A
        ' date at most one day after 1900-01-01 counts as none given and becomes Now: the default
        ' gives 0 days and 1900-01-02 gives 1, so both become Now.
        dtOP = CDate(strOpDate)
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOP) <= 1 Then dtOP = Now
        bReturn = True
        strErrorMsg1 = ""
        If lFeeID > 0 Then
            ' Codes are written only when not empty, so an empty field here never clears a code
            ' already on the row.
            If strFeeOverCode <> "" Then
                strSet = strSet & "FeeOverCode='" & G_objService.SB_FormatSQLString(strFeeOverCode) & "',"
            End If
            If strFeeInvoCode <> "" Then
                strSet = strSet & "FeeInvoCode ='" & G_objService.SB_FormatSQLString(strFeeInvoCode) & "',"
            End If
            If lVoucherID > 0 Then
                strSet = strSet & "VoucherID=" & lVoucherID.ToString & ","
            End If
            ' The note is appended to the stored FeeNote rather than replacing it.
            If strFeeNote.Length > 0 Then
                strSet = strSet & "FeeNote=FeeNote+'" & G_objService.SB_FormatSQLString(strFeeNote) & "',"
            End If
            Select Case lOperateType
                Case 1
                    strOK = "FeeChkFlag=" & lOprate & ",FeeChkDate='" & Format(dtOP, "yyyy-MM-dd HH:mm:ss") & "',FeeChkPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    ' strAuto keeps rows whose flag is already 1 out of the update, so repeating
                    ' an operation does not overwrite its date or person.
                    strAuto = " And FeeChkFlag != 1 "
                Case 2
                    strOK = "FeeRcvFlag=" & lOprate & ",FeeRcvDate='" & Format(dtOP, "yyyy-MM-dd HH:mm:ss") & "',FeeRcvPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAuto = " And FeeRcvFlag != 1 "
                Case 3
                    If lOprate = 1 Then
                        ' Full write-off: the row's FeeOverAmount becomes its FeeAmount, and
                        ' cOPFeeAmount takes the remainder read before the update, for the logs.
                        ' Example: FeeAmount 500 and FeeOverAmount 200 give 300 to log, and the
                        ' row ends at 500.
                        strSet = strSet & "FeeOverAmount=FeeAmount,"
                        cOPFeeAmount = GetFeeOverAllAmount(lFeeID)
                    Else
                        ' Partial write-off. A result of 0 stops with the message from
                        ' CheckFeeOverPart, and 1 keeps lOprate. A result of 2 means the amount
                        ' clears the rest, so lOprate becomes 1 and the fee is flagged as fully
                        ' written off. cOPFeeAmount comes back with the sign of the stored fee.
                        Select Case CheckFeeOverPart(lFeeID, cOPFeeAmount)
                            Case 0 : Return False
                            Case 1
                            Case 2 : lOprate = 1
                        End Select
                        If cOPFeeAmount <> 0 Then
                            ' Example: a stored FeeOverAmount of 200 plus a request of 100 leaves
                            ' 300 on the row.
                            strSet = strSet & "FeeOverAmount=FeeOverAmount + " & cOPFeeAmount.ToString & ","
                        End If
                    End If
                    ' The person number comes from parameter 101, as MakingPersonNo does on save.
                    strOK = "FeeOverFlag=" & lOprate & ",FeeOverDate='" & Format(dtOP, "yyyy-MM-dd HH:mm:ss") & "',FeeOverPsnNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAuto = " And FeeOverFlag != 1 "
            End Select
            If bReturn Then
                strSQL = "Update SvcOrderFee Set " & strSet & strOK & " Where (OrderFeeID=" & lFeeID & ")" & strAuto
                If Len(strSet2) > 0 Then
                    strSQL = strSQL & vbCrLf & strSet2
                End If
                ' From here, bReturn reflects only the result of this update.
                bReturn = G_objService.DB_ExecUpdateSQL(strSQL, False)
                ' For write-offs, the account totals of the fee's account are refreshed through
                ' SvcAccount when the row has an account above 0.
                If lOperateType = 3 Then
                    rcdLoad = G_objService.DB_ExecSelectSQL("Select AccountID From SvcOrderFee Where OrderFeeID=" & lFeeID.ToString, False)
                    If Not rcdLoad.EOF Then
                        If G_objService.SB_MyVal(rcdLoad.Fields("AccountID").Value) > 0 Then
                            Dim objFeeAcc As New SvcAccount
                            objFeeAcc.SetService(G_objService)
                            objFeeAcc.CheckAccountTotalFee(G_objService.SB_MyVal(rcdLoad.Fields("AccountID").Value))
                        End If
                    End If
                End If
            End If
            lVFLID = 0
            If bReturn Then
                Select Case lOperateType
                    Case 1
                        ' lVFLID takes 1100, 1101 or 1102 by operation type and is passed to
                        ' GetAccLogSQL, with text built from DB_ConstConvert of lOprate.
                        strErrorMsg1 = "费用" & G_objService.DB_ConstConvert(False, 1, lOprate) : lVFLID = 1100
                    Case 2
                        strErrorMsg1 = "费用" & G_objService.DB_ConstConvert(False, 1, lOprate) : lVFLID = 1101
                    Case 3
                        strErrorMsg1 = "费用" & G_objService.DB_ConstConvert(False, 46, lOprate) : lVFLID = 1102
                        ' Write-offs also get a SysAccOverLog record holding the fee id in its
                        ' AccountID property, plus the voucher id argument, the operation date,
                        ' the codes and cOPFeeAmount.
                        Dim objAccOverLog As New SysAccOverLog
                        objAccOverLog.SetService(G_objService)
                        objAccOverLog.AccountID = lFeeID
                        objAccOverLog.VoucherID = lVoucherID
                        objAccOverLog.AccOverType = 1100
                        objAccOverLog.OPOverDate = dtOP
                        objAccOverLog.OverFee = cOPFeeAmount
                        objAccOverLog.OverInvoCode = strFeeInvoCode
                        objAccOverLog.OverCallCode = strFeeOverCode
                        objAccOverLog.SaveToDB()
                End Select
                ' The account log entry is written with the fee id, the code chosen above and the
                ' amount handled.
                G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lFeeID, lVFLID, strErrorMsg1, "", "", "", "", cOPFeeAmount, 0, "", ""), False)
                ' The system log line is filed under the fee's order bill, which is read from the
                ' row.
                rcdLoad = G_objService.DB_ExecSelectSQL("Select OrderBillID from SvcOrderFee where SvcOrderFee.OrderFeeID=" & lFeeID.ToString, False)
                If Not rcdLoad.EOF Then
                    Dim strLog As String
                    strLog = "费用销账: FeeID=" & lFeeID.ToString
                    G_objService.LG_WriteToLog(strLog, G_objService.SB_MyVal(rcdLoad.Fields("OrderBillID").Value))
                End If
            End If
        Else
            strErrorMsg = "帐单ID号不对!"
            bReturn = False
        End If
        Return bReturn
    End Function

    ''' <summary>
    ''' Fills defaults just before both insert and update. The print name comes from the fee type's
    ''' FeeTypeNameC when empty and a fee type is set. The maker comes from parameter 101 and the
    ''' department from parameter 100 when they are empty. A fee type that fails to load leaves the
    ''' print name empty.
    ''' </summary>
    Private Sub CheckPrintFeeName()
        Dim objFeeType As MTFeeType
        If strPrintFeeName.Length = 0 Then
            If strFeeTypeNo.Length > 0 Then
                objFeeType = New MTFeeType
                objFeeType.SetService(G_objService)
                If objFeeType.LoadFromDB(strFeeTypeNo) Then
                    strPrintFeeName = objFeeType.FeeTypeNameC
                End If
            End If
        End If
        ' Today has no time part, so a new fee's MakingDate is stored at 00:00:00.
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtMakingDate) <= 0 Then dtMakingDate = Today
        If strMakingPersonNo.Length = 0 Then
            strMakingPersonNo = G_objService.LG_GetParaStr(101)
        End If
        If strDepartmentNo.Length = 0 Then
            strDepartmentNo = G_objService.LG_GetParaStr(100)
        End If
    End Sub

    Private Sub JPFeeCheck()
        ' This block runs only when system value 10500 is above 0.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10500)) > 0 Then
            Dim rcdInit As ADODB.Recordset
            ' For a fee with no account and a fee type, tax comes from MTFeeType and is raised to
            ' at least 1000. With no matching row, the current value is kept and still floored.
            If lAccountID < 0 Then
                If Len(strFeeTypeNo) > 0 Then
                    rcdInit = G_objService.DB_ExecSelectSQL("Select TaxAmount From MTFeeType Where FeeTypeNo='" & G_objService.SB_FormatSQLString(strFeeTypeNo) & "'", False)
                    If Not rcdInit.EOF Then cTaxAmount = G_objService.SB_MyVal(rcdInit.Fields("TaxAmount").Value)
                    If cTaxAmount < 1000 Then cTaxAmount = 1000
                End If
            End If
            If lCurrencyType = 0 Then
                ' Math.Round on a Decimal rounds halves to the even neighbour: 12.5 becomes 12 and
                ' 13.5 becomes 14.
                cFeeAmount = Math.Round(cFeeAmount, 0)
            End If
        End If
        ' This runs whatever the system value, for fees without an account, and takes the initial
        ' currency and amount after any rounding above. A stored AccountID of 0 loaded from the
        ' database passes neither this test nor the tests for above 0.
        If lAccountID < 0 Then
            lInitCurrType = lCurrencyType
            cInitAmount = cFeeAmount
        End If
        If lCurrencyType = 0 Then
            cExchangeRate = 1
        End If
    End Sub

    ''' <summary>
    ''' Runs only for fees with an account and a flagged content change. It loads the stored row
    ''' into a second SvcOrderFee and notes old and new values for seven fields that differ.
    ''' Example: fee 5 with amount 100 changed to 120 gives Account Fee Change! ID=5 Amount:100 120.
    ''' If that load fails, the comparison runs against ClearData defaults.
    ''' </summary>
    Private Sub LogFeeUpdate()
        If lAccountID > 0 And bContentChange Then
            Dim objFeeOLD As New SvcOrderFee, strNote As String
            objFeeOLD.SetService(G_objService)
            objFeeOLD.LoadFromDB(lOrderFeeID)
            strNote = "Account Fee Change! ID=" & lOrderFeeID.ToString
            If objFeeOLD.FeeAmount <> cFeeAmount Then
                strNote = strNote & " Amount:" & objFeeOLD.FeeAmount & " " & cFeeAmount
            End If
            If objFeeOLD.FeeTypeNo <> strFeeTypeNo Then
                strNote = strNote & " FeeType:" & objFeeOLD.FeeTypeNo & " " & strFeeTypeNo
            End If
            If objFeeOLD.CreditDebitType <> lCreditDebitType Then
                strNote = strNote & " CDT/DBT:" & objFeeOLD.CreditDebitType & " " & lCreditDebitType
            End If
            If objFeeOLD.CurrencyType <> lCurrencyType Then
                strNote = strNote & " Curr:" & objFeeOLD.CurrencyType & " " & lCurrencyType
            End If
            If objFeeOLD.AccountType <> lAccountType Then
                strNote = strNote & " AccType:" & objFeeOLD.AccountType & " " & lAccountType
            End If
            If objFeeOLD.TaxAmount <> cTaxAmount Then
                strNote = strNote & " Tax:" & objFeeOLD.TaxAmount & " " & cTaxAmount
            End If
            If objFeeOLD.PrintAmount <> cPrintAmount Then
                strNote = strNote & " PrtAmount:" & objFeeOLD.PrintAmount & " " & cPrintAmount
            End If
            ' The note is logged under code 105 against the account with the new amount, then
            ' copied to the system log for the order bill.
            G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccountID, 105, strNote, "", "", "", "", cFeeAmount, 0, "", ""), False)
            Dim strLog As String
            strLog = "费用修改: AccID=" & lAccountID.ToString & " " & strNote
            G_objService.LG_WriteToLog(strLog, lOrderBillID)
        End If
    End Sub

    ''' <summary>
    ''' Returns the part of the fee not yet written off, FeeAmount minus FeeOverAmount. A row
    ''' already flagged 1, or a missing row, gives 0. Example: 500 and 200 give 300.
    ''' </summary>
    Private Function GetFeeOverAllAmount(ByVal lFeeID As Integer) As Decimal
        Dim rcdLoad As ADODB.Recordset
        rcdLoad = G_objService.DB_ExecSelectSQL("Select (FeeAmount-FeeOverAmount) From SvcOrderFee Where FeeOverFlag != 1 And OrderFeeID=" & lFeeID.ToString, False)
        If Not rcdLoad.EOF Then
            Return G_objService.SB_MyVal(rcdLoad.Fields(0).Value)
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Only fills the house bill when the order bill id is above 0 and no house bill is set.
    ''' </summary>
    Private Sub CheckHBillID()
        If lOrderBillID > 0 And lHBillID < 1 Then
            ' Runs after the SV_GetSubOrderBillID lookup in SaveToDB, so it acts only when that
            ' lookup left the value below 1.
            lHBillID = GetMBLToHBLID(G_objService, lOrderBillID)
        End If

    End Sub

    ''' <summary>
    ''' Returns 0 for a rejected request, 1 for a partial write-off and 2 when the amount equals the
    ''' unwritten remainder. The ByRef parameter cFeeAmount hides the field of the same name; it
    ''' holds the requested amount and comes back with the stored fee's sign.
    ''' </summary>
    Private Function CheckFeeOverPart(ByVal lFeeID As Integer, ByRef cFeeAmount As Decimal) As Integer
        Dim rcdLoad As ADODB.Recordset, cTmp1 As Decimal, cTmp2 As Decimal, cZF As Decimal, cTmp11 As Decimal, cTmp22 As Decimal, cZZ As Decimal
        CheckFeeOverPart = 0
        ' A zero amount is rejected before any query.
        If cFeeAmount = 0 Then
            strErrorMsg = "部分销帐金额不能为零!"
            Exit Function
        End If
        ' Only rows not fully written off qualify, so a fee already flagged 1 gets the not-found
        ' message.
        rcdLoad = G_objService.DB_ExecSelectSQL("Select FeeAmount,FeeOverAmount From SvcOrderFee Where FeeOverFlag != 1 And OrderFeeID=" & lFeeID.ToString, False)
        If Not rcdLoad.EOF Then
            ' Both branches compare absolute values, so the sign of the request does not matter;
            ' the stored amount's sign only decides the sign returned. Example: stored 500,
            ' written off 200, request -300: 300 - 300 = 0 gives 2, and the request becomes 300.
            If G_objService.SB_MyVal(rcdLoad.Fields("FeeAmount").Value) >= 0 Then
                cTmp1 = Math.Abs(G_objService.SB_MyVal(rcdLoad.Fields("FeeAmount").Value) - G_objService.SB_MyVal(rcdLoad.Fields("FeeOverAmount").Value))
                cTmp2 = Math.Abs(cFeeAmount)
                cZZ = cTmp1 - cTmp2
                If cZZ > 0 Then
                    CheckFeeOverPart = 1
                ElseIf cZZ = 0 Then
                    CheckFeeOverPart = 2
                Else
                    strErrorMsg = "销帐金额不对,费用未销帐金额必须大于准备销帐金额!"
                    CheckFeeOverPart = 0
                End If
                ' The amount is normalized even when the result is 0.
                cFeeAmount = Math.Abs(cFeeAmount)
            Else
                ' Example: stored -500, written off -200, request 100: the remainder 300 minus 100
                ' is above 0, so the result is 1 and the request becomes -100.
                cTmp11 = Math.Abs(G_objService.SB_MyVal(rcdLoad.Fields("FeeAmount").Value) - G_objService.SB_MyVal(rcdLoad.Fields("FeeOverAmount").Value))
                cTmp22 = Math.Abs(cFeeAmount)
                cZF = cTmp11 - cTmp22
                If cZF > 0 Then
                    CheckFeeOverPart = 1
                ElseIf cZF = 0 Then
                    CheckFeeOverPart = 2
                Else
                    strErrorMsg = "销帐金额不对,费用未销帐金额必须大于准备销帐金额!"
                    CheckFeeOverPart = 0
                End If
                cFeeAmount = -Math.Abs(cFeeAmount)
            End If
        Else
            strErrorMsg = "此费用为已销帐或未找到!"
            CheckFeeOverPart = 0
        End If
    End Function

End Class
