' Holds one set of invoicing details as read-write properties, each a plain pass-through to a
' private field with a default value; nothing here validates, derives or formats data, so callers
' fill and read the fields directly.
Imports LanleTec
Imports AWTruckBase
Imports CalvoBex
Imports System.Data.SqlClient
Imports NPOI.HSSF.UserModel
Imports NPOI.HSSF.Util
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel
Public Class Invoicing '开票信息
    ''' <summary>
    ''' String fields start as String.Empty rather than Nothing, so a property that was never set
    ''' reads back as an empty string and string calls on it don't fail.
    ''' </summary>
    Private _InvoiceTitle As String = String.Empty
    Private _TaxpayerRecogCode As String = String.Empty
    ''' <summary>
    ''' Starts at -1 rather than 0, so a currency type that was never set can be told apart from a
    ''' real code of 0.
    ''' </summary>
    Private _CurrencyType As Integer = -1
    Private _CurrencyName As String = String.Empty
    Private _BankNameC As String = String.Empty
    Private _BankAccount As String = String.Empty
    Private _InvoiceAddress As String = String.Empty
    Private _Tel As String = String.Empty
    Private _InvoiceIssuedPsnName As String = String.Empty
    Private _InvoiceCheckedPsnName As String = String.Empty
    Private _InvoiceCashPsnName As String = String.Empty
    Private _SectionBankDtlNo As String = String.Empty
    ''' <summary>
    ''' Starts at 0 and, like every integer property here, takes any value the caller assigns.
    ''' </summary>
    Private _DefaultFlag As Integer = 0
    ''' <summary>
    ''' Starting at -1 leaves none of the codes listed beside it selected until a caller assigns
    ''' one.
    ''' </summary>
    Private _InvoiceSpecie As Integer = -1 '0 普票1专票2全
    '开票人名称
    Public Property InvoiceTitle() As String
        Get
            Return Me._InvoiceTitle
        End Get
        Set(ByVal Value As String)
            Me._InvoiceTitle = Value
        End Set
    End Property
    '纳税人识别号
    Public Property TaxpayerRecogCode() As String
        Get
            Return Me._TaxpayerRecogCode
        End Get
        Set(ByVal Value As String)
            Me._TaxpayerRecogCode = Value
        End Set
    End Property

    '币种类型
    Public Property CurrencyType() As Integer
        Get
            Return Me._CurrencyType
        End Get
        Set(ByVal Value As Integer)
            ' Stores the value as given; it is not checked against any list of currency codes, and
            ' CurrencyName is not updated to match.
            Me._CurrencyType = Value
        End Set
    End Property

    '币种名称
    Public Property CurrencyName() As String
        Get
            Return Me._CurrencyName
        End Get
        Set(ByVal Value As String)
            Me._CurrencyName = Value
        End Set
    End Property
    '开户行及帐号
    '银行名称
    Public Property BankNameC() As String
        Get
            Return Me._BankNameC
        End Get
        Set(ByVal Value As String)
            Me._BankNameC = Value
        End Set
    End Property
    '开户帐号
    Public Property BankAccount() As String
        Get
            Return Me._BankAccount
        End Get
        Set(ByVal Value As String)
            ' Kept as a string, so an account number keeps leading zeros and is never rounded as a
            ' number would be.
            Me._BankAccount = Value
        End Set
    End Property
    Public Property InvoiceAddress() As String
        Get
            Return Me._InvoiceAddress
        End Get
        Set(ByVal Value As String)
            Me._InvoiceAddress = Value
        End Set
    End Property
    Public Property Tel() As String
        Get
            Return Me._Tel
        End Get
        Set(ByVal Value As String)
            Me._Tel = Value
        End Set
    End Property

    '开票人
    Public Property InvoiceIssuedPsnName() As String
        Get
            Return Me._InvoiceIssuedPsnName
        End Get
        Set(ByVal Value As String)
            Me._InvoiceIssuedPsnName = Value
        End Set
    End Property
    '复核人
    Public Property InvoiceCheckedPsnName() As String
        Get
            Return Me._InvoiceCheckedPsnName
        End Get
        Set(ByVal Value As String)
            Me._InvoiceCheckedPsnName = Value
        End Set
    End Property
    '收款人
    Public Property InvoiceCashPsnName() As String
        Get
            Return Me._InvoiceCashPsnName
        End Get
        Set(ByVal Value As String)
            Me._InvoiceCashPsnName = Value
        End Set
    End Property

    Public Property SectionBankDtlNo() As String
        Get
            Return Me._SectionBankDtlNo
        End Get
        Set(ByVal Value As String)
            Me._SectionBankDtlNo = Value
        End Set
    End Property
    Public Property DefaultFlag() As Integer
        Get
            Return Me._DefaultFlag
        End Get
        Set(ByVal Value As Integer)
            Me._DefaultFlag = Value
        End Set
    End Property

    Public Property InvoiceSpecie() As Integer
        Get
            Return Me._InvoiceSpecie
        End Get
        Set(ByVal Value As Integer)
            ' No range check: values outside the listed codes, including the -1 default, pass
            ' through unchanged.
            Me._InvoiceSpecie = Value
        End Set
    End Property


End Class
