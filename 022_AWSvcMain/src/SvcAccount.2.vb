' Maps one SvcAccount row to private fields, tracks edits through lObjStatus, and turns the fields
' into Insert or Update SQL that the shared G_objService runs. Property setters move a loaded
' object to the changed state. SaveToDB then inserts for SYS_NEW, updates for SYS_CHANGED and
' writes nothing for SYS_LOADED, so a fresh object must be given SYS_NEW through ObjStatus before
' it can be inserted. Other methods act on stored accounts by ID: they confirm, write off, print,
' void or reverse an account, rebuild its totals from its SvcOrderFee rows, convert its currency
' and attach or detach fees. SetService must succeed first, since every database step goes through
' G_objService.
Option Strict Off
Option Explicit On

Imports ADODB
Imports CalvoBex.SysConst
Imports CalvoBex
''' <summary>
''' G_objService is reached as Me.G_objService in CheckArray, so the service handle used by every
''' query here is a member that comes from SysBaseCargo.
''' </summary>
Public Class SvcAccount
    Inherits CalvoBex.SysBaseCargo
    'Error string
    Private strErrorMsg As String

    '**********************Atribute Of Object************************

    Private lObjStatus As SysObjStatusConstants
    ''' <summary>
    ''' Database key of the row. It is -1 after ClearData and after CopyFromDB, and it is filled
    ''' from DB_GetInsertID when SaveToDB inserts; LoadFromDB and Delete fall back to it when no key
    ''' is passed.
    ''' </summary>
    Private lAccountID As Integer
    Private lOrderBillID As Integer
    Private lHBillID As Integer
    Private lAccountType As Integer
    Private lCurrencyType As Integer
    Private strAccountObjectNo As String
    Private strTitleObjectNo As String
    Private strObjectName As String
    Private cTotalFeeAmount As Decimal
    Private cOverFeeAmount As Decimal
    Private lCreditDebitType As Integer
    Private strAccountCode As String
    Private strInvoiceCode As String
    Private strCallCode As String
    Private strCheckCode As String
    Private lPayDayCount As Integer
    Private lAccBillPayType As Integer
    Private lAccountPayType As Integer
    Private lStatusAccountType As Integer
    Private strAccountNote As String
    Private dtMakingDate As Date
    Private strMakingPersonNo As String
    Private dtLatestDate As Date
    Private strLatestPersonNo As String
    Private lCheckFlag As Integer
    Private dtCheckDate As Date
    Private strCheckPersonNo As String
    Private lReceiveFlag As Integer
    Private dtReceiveDate As Date
    Private strReceivePersonNo As String
    Private lOverFlag As Integer
    Private dtOverDate As Date
    Private strOverPersonNo As String
    Private lPrintFlag As Integer
    Private dtPrintDate As Date
    Private strPrintPersonNo As String
    Private strClassNo As String
    Private strDepartmentNo As String
    Private strSubAccountCode As String
    Private strCancelNote As String
    Private lInvoiceType As Integer
    Private lTransFlag As Integer
    Private dtTransDate As Date
    Private cAccExchRate As Decimal
    Private dtEstimatePayDate As Date
    Private cTotalTaxAmount As Decimal = 0
    Private cTaxRate As Decimal
    ''' <summary>
    ''' Not written by GetInsertSQL or GetUpdateSQL and not reset by ClearData; OverAccount passes
    ''' it into the write-off account log and the SysAccOverLog record.
    ''' </summary>
    Private strBankNo As String = ""
    ''' <summary>
    ''' Not written to the SvcAccount row; OverAccount uses it as the paid amount of the
    ''' SysAccOverLog record only when a voucher ID of 1 or more is given.
    ''' </summary>
    Private cPayAmount As Decimal = 0
    Private lPayCurrencyType As Integer = 0
    ''' <summary>
    ''' Text gathered by the setters of CheckFlag, ReceiveFlag, OverFlag, PrintFlag and TransFlag
    ''' when an already nonzero flag is changed. SaveToDB adds it to the account log and the program
    ''' log on an update and empties it only after the update succeeds; ClearData does not touch it.
    ''' </summary>
    Private strOverChangeLog As String = ""
    Private lInitCurrType As Integer
    Private cInitTotalAmount As Decimal
    Private strVATNote As String
    Private strVATTypeName As String
    Private lInvoID As Integer
    Private lCheckNoteID As Integer
    Private lAccVoucherID As Integer
    Private lFinCloseFlag As Integer
    Private dtFinCloseDate As Date
    Private strFinClosePersonNo As String
    Private lFinOverFlag As Integer
    Private dtFinOverDate As Date
    Private strFinOverPersonNo As String
    ''' <summary>
    ''' Holds the AccOp column groups (AccOp1Flag, AccOp1PersonNo, AccOp1Date and so on), with index
    ''' 0 for group 1; the indexed properties take 1-based positions.
    ''' </summary>
    Private ArrayItem() As TPMyOP
    ''' <summary>
    ''' Number of usable ArrayItem entries. It stays 0 until CheckArray sizes the array, and while
    ''' it is 0 the AccOp properties ignore writes and the SQL builders add no AccOp columns.
    ''' </summary>
    Private lArrayCount As Integer = 0
    ''' <summary>
    ''' One AccOp column group: flag, person number and date, read and written under the names
    ''' AccOp&lt;n&gt;Flag, AccOp&lt;n&gt;PersonNo and AccOp&lt;n&gt;Date.
    ''' </summary>
    Private Structure TPMyOP
        Dim lAccOpFlag As Integer
        Dim strAccOpPersonNo As String
        Dim dtAccOpDate As Date
    End Structure
    ''' <summary>
    ''' Starts as a cleared object: SYS_UNCHANGED, ID -1, tax rate 1000, making date today and the
    ''' other dates at 1900-01-01. No service is attached yet, so SetService must be called before
    ''' any database method.
    ''' </summary>
    Sub New()
        MyBase.New()
        Call SetDefaultNew()
    End Sub
    ''' <summary>
    ''' Stores the service only when its database is connected. On False the previous G_objService
    ''' is kept, which for a new object means none.
    ''' </summary>
    Public Function SetService(ByRef objSvc As SysServer) As Boolean
        If objSvc.DB_IsConnect Then
            G_objService = objSvc
            Return True
        Else
            Return False
        End If
    End Function
    '************************Atribute Of SvcAccount ********************************************
    Public Property ObjStatus() As SysObjStatusConstants
        '取对象当前的状态属性的值
        Get
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As SysObjStatusConstants)
            ' Writes the state directly, without ChangeObjStatus. Callers use this to set SYS_NEW,
            ' the only state in which SaveToDB inserts.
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
    Public Property AccountID() As Integer
        Get
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' Unlike the other data setters, this one does not call ChangeObjStatus, so pointing
            ' the object at another ID leaves its state as it was; GetUpdateSQL then targets the
            ' new ID.
            lAccountID = Value
        End Set
    End Property
    Public Property OrderBillID() As Integer
        Get
            OrderBillID = lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            ' Every data setter follows this shape: assigning the current value does nothing, and
            ' a real change calls ChangeObjStatus, which only turns SYS_LOADED into SYS_CHANGED.
            ' Re-assigning loaded values therefore leaves SaveToDB with nothing to write.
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
    ''' The stored sign and CreditDebitType move together. GetUpdateSQL negates a positive total and
    ''' swaps the type for AccountType 100 and above, and CheckAccountTotalFee recomputes both from
    ''' the fees.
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
    ''' <summary>
    ''' Before each save, CheckObjectName forces this to 0 when OverFlag is 0 and to the total when
    ''' OverFlag is 1, so a directly set value only sticks for other OverFlag values. In OverAccount
    ''' it is the input amount for a partial write-off.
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
    Public Property AccountCode() As String
        Get
            AccountCode = strAccountCode
        End Get
        Set(ByVal Value As String)
            If strAccountCode <> Value Then
                strAccountCode = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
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
    Public Property PayDayCount() As Integer
        Get
            PayDayCount = lPayDayCount
        End Get
        Set(ByVal Value As Integer)
            If lPayDayCount <> Value Then
                lPayDayCount = Value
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
    ''' OverAccount's void sets this to 10 in the database, and CheckAccountTotalFee deletes an
    ''' empty account only while it is 0.
    ''' </summary>
    Public Property StatusAccountType() As Integer
        Get
            StatusAccountType = lStatusAccountType
        End Get
        Set(ByVal Value As Integer)
            If lStatusAccountType <> Value Then
                lStatusAccountType = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property AccountNote() As String
        Get
            AccountNote = strAccountNote
        End Get
        Set(ByVal Value As String)
            If strAccountNote <> Value Then
                strAccountNote = Value
                ChangeObjStatus()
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
    Public Property CheckFlag() As Integer
        Get
            CheckFlag = lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                ' A change is logged only when the old flag is nonzero and lObjStatus is nonzero.
                ' For example, a loaded value of 1 set to 0 appends "CheckFlag Manual
                ' Change!(1->0)", while a change from 0 to 1 appends nothing. The same rule is
                ' repeated in ReceiveFlag, OverFlag, PrintFlag and TransFlag.
                If lCheckFlag <> 0 And Me.lObjStatus <> 0 Then strOverChangeLog += "CheckFlag Manual Change!(" & lCheckFlag.ToString & "->" & Value.ToString & ")"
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
                If lReceiveFlag <> 0 And Me.lObjStatus <> 0 Then strOverChangeLog += "ReceiveFlag Manual Change!(" & lReceiveFlag.ToString & "->" & Value.ToString & ")"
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
                ' OverAccount writes OverFlag straight to the database, so this setter and its log
                ' text apply only to edits saved with SaveToDB.
                If lOverFlag <> 0 And Me.lObjStatus <> 0 Then strOverChangeLog += "OverFlag Manual Change!(" & lOverFlag.ToString & "->" & Value.ToString & ")"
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
    Public Property PrintFlag() As Integer
        Get
            PrintFlag = lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrintFlag <> Value Then
                If lPrintFlag <> 0 And Me.lObjStatus <> 0 Then strOverChangeLog += "PrintFlag Manual Change!(" & lPrintFlag.ToString & "->" & Value.ToString & ")"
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

    Public Property SubAccountCode() As String
        Get
            SubAccountCode = strSubAccountCode
        End Get
        Set(ByVal Value As String)
            If strSubAccountCode <> Value Then
                strSubAccountCode = Value
                Call ChangeObjStatus()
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
                ' Changing the title object also replaces ObjectName with the name looked up for
                ' it, bypassing the ObjectName setter. A custom name must therefore be set after
                ' TitleObjectNo, and the lookup needs G_objService to be set.
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.TO_Class, strTitleObjectNo)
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            TransFlag = lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                If lTransFlag <> 0 And Me.lObjStatus <> 0 Then strOverChangeLog += "TransFlag Manual Change!(" & lTransFlag.ToString & "->" & Value.ToString & ")"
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
    ''' <summary>
    ''' A rate of 0 or 1 on a nonzero currency is replaced by a lookup in CheckExchRate when saving;
    ''' any other value is kept.
    ''' </summary>
    Public Property AccExchRate() As Decimal
        Get
            AccExchRate = cAccExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cAccExchRate <> Value Then
                cAccExchRate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EstimatePayDate() As Date
        Get
            EstimatePayDate = dtEstimatePayDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimatePayDate <> Value Then
                dtEstimatePayDate = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Default indexed property over the AccOp groups, 1-based: index 1 maps to ArrayItem(0).
    ''' Out-of-range reads return 0 and out-of-range writes are ignored; before CheckArray has run,
    ''' every index is out of range.
    ''' </summary>
    Default Public Property AccOpFlag(ByVal lIdx As Integer) As Integer
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                AccOpFlag = ArrayItem(lIdx - 1).lAccOpFlag
            End If
        End Get
        Set(ByVal Value As Integer)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).lAccOpFlag <> Value Then
                    ArrayItem(lIdx - 1).lAccOpFlag = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Out-of-range reads return an empty string rather than the Nothing default.
    ''' </summary>
    Public Property AccOpPersonNo(ByVal lIdx As Integer) As String
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                AccOpPersonNo = ArrayItem(lIdx - 1).strAccOpPersonNo
            Else
                AccOpPersonNo = ""
            End If
        End Get
        Set(ByVal Value As String)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).strAccOpPersonNo <> Value Then
                    ArrayItem(lIdx - 1).strAccOpPersonNo = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Out-of-range reads return the Date default value, not the 1900-01-01 that CheckArray puts in
    ''' a fresh group.
    ''' </summary>
    Public Property AccOpDate(ByVal lIdx As Integer) As Date
        Get
            If lIdx > 0 And lIdx <= lArrayCount Then
                AccOpDate = ArrayItem(lIdx - 1).dtAccOpDate
            End If
        End Get
        Set(ByVal Value As Date)
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).dtAccOpDate <> Value Then
                    ArrayItem(lIdx - 1).dtAccOpDate = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the other setters, this one does not call ChangeObjStatus, so setting it never makes
    ''' a loaded object saveable.
    ''' </summary>
    Public Property BankNo() As String
        Get
            BankNo = strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo <> Value Then
                strBankNo = Value
            End If
        End Set
    End Property
    Public Property PayAmount() As Decimal
        Get
            PayAmount = cPayAmount
        End Get
        Set(ByVal Value As Decimal)
            If cPayAmount <> Value Then
                cPayAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property PayCurrencyType() As Integer
        Get
            PayCurrencyType = lPayCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lPayCurrencyType <> Value Then
                lPayCurrencyType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved with the row, but CheckAccountTotalFee recomputes it in the database while PrintFlag
    ''' is 0. OverAccount type 4 and MakeAccPrintFlag take a positive value from this object into
    ''' their print update.
    ''' </summary>
    Public Property TotalTaxAmount() As Decimal
        Get
            TotalTaxAmount = cTotalTaxAmount
        End Get
        Set(ByVal Value As Decimal)
            If cTotalTaxAmount <> Value Then
                cTotalTaxAmount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored scaled by 1000. The tax formula in CheckAccountTotalFee computes
    ''' Total×(1−1000/TaxRate), so the default 1000 yields zero tax. SaveToDB passes this value
    ''' through CheckTaxRate before writing.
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
    Public Property InitTotalAmount() As Decimal
        Get
            InitTotalAmount = cInitTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInitTotalAmount <> Value Then
                cInitTotalAmount = Value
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
    Public Property VATTypeName() As String
        Get
            VATTypeName = strVATTypeName
        End Get
        Set(ByVal Value As String)
            If strVATTypeName <> Value Then
                strVATTypeName = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property InvoID() As Integer
        Get
            InvoID = lInvoID
        End Get
        Set(ByVal Value As Integer)
            If lInvoID <> Value Then
                lInvoID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property CheckNoteID() As Integer
        Get
            CheckNoteID = lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            If lCheckNoteID <> Value Then
                lCheckNoteID = Value
                ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccVoucherID() As Integer
        Get
            AccVoucherID = lAccVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lAccVoucherID <> Value Then
                lAccVoucherID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Set in the database by MakeAccFinClose, or by MakeAccPrintFlag for sibling accounts; any
    ''' nonzero value blocks Delete, like the other workflow flags.
    ''' </summary>
    Public Property FinCloseFlag() As Integer
        Get
            FinCloseFlag = lFinCloseFlag
        End Get
        Set(ByVal Value As Integer)
            If lFinCloseFlag <> Value Then
                lFinCloseFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinCloseDate() As Date
        Get
            FinCloseDate = dtFinCloseDate
        End Get
        Set(ByVal Value As Date)
            If dtFinCloseDate <> Value Then
                dtFinCloseDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinClosePersonNo() As String
        Get
            FinClosePersonNo = strFinClosePersonNo
        End Get
        Set(ByVal Value As String)
            If strFinClosePersonNo <> Value Then
                strFinClosePersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinOverFlag() As Integer
        Get
            FinOverFlag = lFinOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lFinOverFlag <> Value Then
                lFinOverFlag = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinOverDate() As Date
        Get
            FinOverDate = dtFinOverDate
        End Get
        Set(ByVal Value As Date)
            If dtFinOverDate <> Value Then
                dtFinOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property
    Public Property FinOverPersonNo() As String
        Get
            FinOverPersonNo = strFinOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strFinOverPersonNo <> Value Then
                strFinOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    '************************Function********************************************
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'Desc:
        '     Load the object detail from DB to object member 
        'Input:  ID
        'Output: None
        'Return: TRUE - Success, FALSE - Error

        On Error GoTo L1

        ' With no key given, the current ID is used. A cleared object has ID -1, so the next check
        ' then returns False without setting an error message.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then Return False
        Dim bReturn As Boolean
        bReturn = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but not the ID or the state; both are set here and
            ' after the If, only on success.
            If LoadDataFromDB(lKey) Then
                lAccountID = lKey
                bReturn = True
            Else
                ' A missing row also jumps to the error block, which clears the object, so a
                ' failed load never leaves earlier values behind.
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        lObjStatus = SysObjStatusConstants.SYS_LOADED

        Return bReturn

L1:

        ' Failure resets everything through ClearData, giving ID -1 and SYS_UNCHANGED, so a later
        ' SaveToDB reports a state error instead of writing.
        ClearData()
        strErrorMsg += ErrorToString()

        Return False    '返回失败

    End Function
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        'Desc: 
        '    To copy a another object using this new object
        'Input: lKey  - object id
        'Output: NONE
        'Return: TRUE - Success, FALSE - Error
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Return False
        End If
        ' Same ID and freshly loaded: the row is not read again. As on the reload path, the ID
        ' drops to -1 and the object is marked unchanged.
        If (lKey = lAccountID) And (lObjStatus = SysObjStatusConstants.SYS_LOADED) Then
            lAccountID = -1
            lObjStatus = SysObjStatusConstants.SYS_UNCHANGED
            Return True
        End If
        ' Loads the source row and then detaches it with ID -1 and SYS_UNCHANGED. To store the
        ' copy as a new row, the caller must set ObjStatus to SYS_NEW before SaveToDB, since
        ' SaveToDB rejects SYS_UNCHANGED.
        If LoadFromDB(lKey) Then
            lAccountID = -1
            lObjStatus = SysObjStatusConstants.SYS_UNCHANGED
            Return True
        Else
            Return False
        End If
    End Function
    Public Function SaveToDB() As Boolean
        'Desc:
        '     Save the object in this object to DB
        'Output:None
        'Return: TRUE - Success, FALSE - Error

        On Error GoTo L1

        Dim strSQL As String

        If G_objService.DB_IsConnect Then
            ' The rate is settled before the state branch, so both insert and update write a
            ' resolved AccExchRate; CheckTaxRate likewise normalizes the tax rate for both paths.
            CheckExchRate()
            Me.cTaxRate = CheckTaxRate(Me.cTaxRate)
            Select Case lObjStatus
                Case SysObjStatusConstants.SYS_NEW
                    ' GetInsertSQL also fills AccountCode, ObjectName, DepartmentNo and the maker
                    ' fields when they are empty, and it forces OverFeeAmount from OverFlag.
                    strSQL = GetInsertSQL()
                    ' The database assigns the key. A result of 0 or less is treated as a failed
                    ' insert, and the object keeps SYS_NEW.
                    lAccountID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccountID > 0 Then
                        lObjStatus = SysObjStatusConstants.SYS_LOADED
                        ' After an insert the two stored procedures run for the order bill and for
                        ' the new account, the same pair the update path runs.
                        Call ExecProcedure(G_objService, 2, 0, Me.lOrderBillID, -1, "", "")
                        Call ExecProcedure(G_objService, 80, 0, Me.lAccountID, -1, "", "")
                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case SysObjStatusConstants.SYS_CHANGED
                    CheckExchRate()
                    ' CheckObjectName runs before GetUpdateSQL, so a missing name is filled in and
                    ' OverFeeAmount is reset to 0 or to the total when OverFlag is 0 or 1.
                    CheckObjectName()
                    ' The statements are joined with line breaks and sent as one batch: the row
                    ' update, the propagation of type, currency and object number to the account's
                    ' fees from UpdateAccAttach, and, when flags were changed by hand, the account
                    ' log insert.
                    strSQL = GetUpdateSQL() & vbCrLf
                    strSQL += UpdateAccAttach()
                    If Me.strOverChangeLog.Length > 0 Then
                        strSQL += vbCrLf & modSysLog.GetAccLogSQL(G_objService, lAccountID, 107, Me.strOverChangeLog, "", "", "", "", cTotalFeeAmount, 0, "", "")
                        Dim strLogString As String = strOverChangeLog & " Amount=" & cTotalFeeAmount.ToString & " AccID=" & lAccountID.ToString
                        ' The program log line is written here, before the batch is executed, with
                        ' the amount and ID as they stand at this point.
                        G_objService.LG_WriteToLog(strLogString, lOrderBillID)
                    End If

                    ' The change log is emptied only on success, so a failed update keeps it for
                    ' the next attempt. The order bill profit and the two procedures are refreshed
                    ' only after the row is written.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = SysObjStatusConstants.SYS_LOADED
                        SaveToDB = True
                        strOverChangeLog = ""
                        '更新轨迹状态
                        G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
                        Call ExecProcedure(G_objService, 2, 0, Me.lOrderBillID, -1, "", "")
                        Call ExecProcedure(G_objService, 80, 0, Me.lAccountID, -1, "", "")
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' A loaded object with no edits saves nothing and reports success.
                Case SysObjStatusConstants.SYS_LOADED
                    Return True
                ' SYS_UNCHANGED and SYS_NO_EXISTED land here, so a cleared or copied object must
                ' be marked SYS_NEW first.
                Case Else
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1

            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Reached after a successful update; the return value was already set to True above.
        Exit Function

L1:

        strErrorMsg += ErrorToString()

        Return False    '返回失败

    End Function

    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        'Desc: Delete object from the database, and set the status -->AT_ObjNoExist
        'Input:  lKey -  The object id
        'Output: None
        'Return: TRUE - Success, FALSE - Error

        On Error GoTo L1
        ' Key fallback works as in LoadFromDB. With no usable key, the error is set and False is
        ' returned without touching the database.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Dim FunReturn As Boolean
            FunReturn = False
            strErrorMsg = "请输入编号!"
            Return FunReturn
        End If

        Dim bReturn As Boolean, strSQL As String
        bReturn = False
        Dim rsTmp As Recordset
        If G_objService.DB_IsConnect Then
            ' The row is reloaded first, so the flag checks below and the log string see the
            ' stored values, not edits held in memory. A failed load has already cleared the
            ' object.
            If LoadFromDB(lKey) Then
                ' Any of the seven workflow flags being nonzero blocks deletion; for example, a
                ' row whose only set flag is PrintFlag 1 is refused.
                If Me.lPrintFlag <> 0 Or Me.lCheckFlag <> 0 Or Me.lReceiveFlag <> 0 Or Me.lOverFlag <> 0 _
                Or Me.lTransFlag <> 0 Or Me.lFinCloseFlag <> 0 Or Me.lFinOverFlag <> 0 Then
                    strErrorMsg = "已经打印、对帐,签收、导出凭证或者销帐,不可删除!"
                    Return False
                End If
                ' Deletion is allowed only when no SvcOrderFee row still points to this account,
                ' so fees must first be detached, for example through AddRemoveFee.
                rsTmp = G_objService.DB_ExecSelectSQL("Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID from  SvcOrderFee,SvcAccount where SvcOrderFee.AccountID=SvcAccount.AccountID and SvcAccount.AccountID= " & lKey, False)
                If rsTmp.EOF Then
                    rsTmp.Close()
                    ' The batch from DeleteAccountSQL removes the account row and also issues a
                    ' fee delete for the same key.
                    strSQL = DeleteAccountSQL(lKey)
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' Profit is refreshed only for a real order bill, while the procedure call
                        ' runs even when OrderBillID is -1.
                        If Me.lOrderBillID > 0 Then G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
                        Call ExecProcedure(G_objService, 2, 0, Me.lOrderBillID, -1, "", "")
                        ' GetLogString reads the loaded fields, so it has to run before ClearData
                        ' below.
                        Call G_objService.LG_WriteToLog(GetLogString(), lOrderBillID)
                        ' This state does not last: ClearData below resets the object to
                        ' SYS_UNCHANGED with ID -1.
                        lObjStatus = SysObjStatusConstants.SYS_NO_EXISTED
                        bReturn = True
                    Else
                        strErrorMsg = "删除数据错误!"
                        GoTo L1
                    End If
                Else
                    rsTmp.Close()
                    strErrorMsg = "此账单下有费用，不可删除!"
                    GoTo L1
                End If
                bReturn = True
            Else
                bReturn = False
            End If
        Else

            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Call ClearData()

        Return bReturn

L1:

        strErrorMsg += ErrorToString()

        Return False    '返回失败

    End Function

    '************************Private Function********************************************
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        'Desc: Only for internal using
        On Error GoTo L0


        Dim rsLoad As Recordset

        ' Reads the whole row. Every numeric column goes through SB_MyVal, every text column
        ' through SB_MyTrim and every date through DB_MyDate. The caller sets the ID and the
        ' state; MakeAccFinClose, MakeAccFinOver and MakeAccPrintFlag call this directly on a
        ' second instance, which therefore stays SYS_UNCHANGED.
        rsLoad = G_objService.DB_ExecSelectSQL("Select * From SvcAccount Where AccountID = " & lKey, False)

        ' No row: returns False and leaves the fields untouched, and LoadFromDB then clears them.
        If rsLoad.EOF Then
            LoadDataFromDB = False
            rsLoad.Close()
            Exit Function
        End If

        ' Get the column data to the member
        LoadDataFromDB = True

        lOrderBillID = G_objService.SB_MyVal(rsLoad.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsLoad.Fields("HBillID").Value)
        lAccountType = G_objService.SB_MyVal(rsLoad.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsLoad.Fields("CurrencyType").Value)
        strAccountObjectNo = G_objService.SB_MyTrim(rsLoad.Fields("AccountObjectNo").Value)
        strObjectName = G_objService.SB_MyTrim(rsLoad.Fields("ObjectName").Value)
        cTotalFeeAmount = G_objService.SB_MyVal(rsLoad.Fields("TotalFeeAmount").Value)
        cOverFeeAmount = G_objService.SB_MyVal(rsLoad.Fields("OverFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsLoad.Fields("CreditDebitType").Value)
        strAccountCode = G_objService.SB_MyTrim(rsLoad.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rsLoad.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(rsLoad.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(rsLoad.Fields("CheckCode").Value)
        lPayDayCount = G_objService.SB_MyVal(rsLoad.Fields("PayDayCount").Value)
        lAccBillPayType = G_objService.SB_MyVal(rsLoad.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(rsLoad.Fields("AccountPayType").Value)
        lStatusAccountType = G_objService.SB_MyVal(rsLoad.Fields("StatusAccountType").Value)
        strAccountNote = G_objService.SB_MyTrim(rsLoad.Fields("AccountNote").Value)
        dtMakingDate = G_objService.DB_MyDate(rsLoad.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsLoad.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("LatestPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rsLoad.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rsLoad.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(rsLoad.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(rsLoad.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(rsLoad.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rsLoad.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsLoad.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("OverPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(rsLoad.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(rsLoad.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsLoad.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsLoad.Fields("DepartmentNo").Value)
        strSubAccountCode = G_objService.SB_MyTrim(rsLoad.Fields("SubAccountCode").Value)
        strTitleObjectNo = G_objService.SB_MyTrim(rsLoad.Fields("TitleObjectNo").Value)
        strCancelNote = G_objService.SB_MyTrim(rsLoad.Fields("CancelNote").Value)
        lInvoiceType = G_objService.SB_MyVal(rsLoad.Fields("InvoiceType").Value)
        lTransFlag = G_objService.SB_MyVal(rsLoad.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rsLoad.Fields("TransDate").Value)
        cAccExchRate = G_objService.SB_MyVal(rsLoad.Fields("AccExchRate").Value)
        dtEstimatePayDate = G_objService.DB_MyDate(rsLoad.Fields("EstimatePayDate").Value)
        cTotalTaxAmount = G_objService.SB_MyVal(rsLoad.Fields("TotalTaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(rsLoad.Fields("TaxRate").Value)
        lInitCurrType = G_objService.SB_MyVal(rsLoad.Fields("InitCurrType").Value)
        cInitTotalAmount = G_objService.SB_MyVal(rsLoad.Fields("InitTotalAmount").Value)
        strVATNote = G_objService.SB_MyTrim(rsLoad.Fields("VATNote").Value)
        strVATTypeName = G_objService.SB_MyTrim(rsLoad.Fields("VATTypeName").Value)
        lInvoID = G_objService.SB_MyVal(rsLoad.Fields("InvoID").Value)
        lCheckNoteID = G_objService.SB_MyVal(rsLoad.Fields("CheckNoteID").Value)
        lAccVoucherID = G_objService.SB_MyVal(rsLoad.Fields("AccVoucherID").Value)
        lFinCloseFlag = G_objService.SB_MyVal(rsLoad.Fields("FinCloseFlag").Value)
        dtFinCloseDate = G_objService.DB_MyDate(rsLoad.Fields("FinCloseDate").Value)
        strFinClosePersonNo = G_objService.SB_MyTrim(rsLoad.Fields("FinClosePersonNo").Value)
        lFinOverFlag = G_objService.SB_MyVal(rsLoad.Fields("FinOverFlag").Value)
        dtFinOverDate = G_objService.DB_MyDate(rsLoad.Fields("FinOverDate").Value)
        strFinOverPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("FinOverPersonNo").Value)
        '加载对帐签收明细
        Call CheckArray()
        Dim iIdx As Integer
        ' CheckArray guarantees one group when a service is set, so AccOp1Flag, AccOp1PersonNo and
        ' AccOp1Date must exist in the table; each further group would need its own numbered
        ' columns.
        For iIdx = 1 To lArrayCount
            ArrayItem(iIdx - 1).lAccOpFlag = G_objService.SB_MyVal(rsLoad.Fields("AccOp" & CStr(iIdx) & "Flag").Value)
            ArrayItem(iIdx - 1).strAccOpPersonNo = G_objService.SB_MyTrim(rsLoad.Fields("AccOp" & CStr(iIdx) & "PersonNo").Value)
            ArrayItem(iIdx - 1).dtAccOpDate = G_objService.DB_MyDate(rsLoad.Fields("AccOp" & CStr(iIdx) & "Date").Value)
        Next
        rsLoad.Close()
        Exit Function
L0:
        strErrorMsg += ErrorToString()
        ' Returning Nothing from a Boolean function gives False, so an error while reading reports
        ' a failed load.
        Return Nothing
    End Function

    Private Function GetUpdateSQL() As String
        'Desc: Only for internal using
        '处理钞单费用金额的正负号问题
        If Me.lAccountType >= 100 Then
            If Me.cTotalFeeAmount > 0 Then
                If Me.lCreditDebitType = CInt(SvcCreditDebitConstants.SCD_Credit) Then
                    Me.lCreditDebitType = CInt(SvcCreditDebitConstants.SCD_Debit)
                Else
                    Me.lCreditDebitType = CInt(SvcCreditDebitConstants.SCD_Credit)
                End If
                Me.cTotalFeeAmount = -Me.cTotalFeeAmount

            End If
        End If
        Dim strSQL As String
        Dim IDx As Integer
        strSQL = "Update SvcAccount Set "     '更新Sql Header的部分!!
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "AccountType=" & lAccountType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "AccountObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        ' Fee amounts go through SB_MyFormatCurrency, while AccExchRate, TotalTaxAmount, TaxRate
        ' and InitTotalAmount below are concatenated with VB's default conversion.
        strSQL = strSQL & "TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(cTotalFeeAmount) & ","
        strSQL = strSQL & "OverFeeAmount=" & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
        strSQL = strSQL & "CreditDebitType=" & lCreditDebitType & ","
        strSQL = strSQL & "AccountCode='" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & "PayDayCount=" & lPayDayCount & ","
        strSQL = strSQL & "AccBillPayType=" & lAccBillPayType & ","
        strSQL = strSQL & "AccountPayType=" & lAccountPayType & ","
        strSQL = strSQL & "StatusAccountType=" & lStatusAccountType & ","
        strSQL = strSQL & "AccountNote='" & G_objService.SB_FormatSQLString(strAccountNote) & "',"
        ' Dates are written as 'yyyy-MM-dd HH:mm:ss' text, so cleared dates go out as 1900-01-01
        ' 00:00:00.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo are taken from the service at save time, not from
        ' dtLatestDate and strLatestPersonNo, so their setters have no effect on the stored row.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & "CheckFlag=" & lCheckFlag & ","
        strSQL = strSQL & "CheckDate='" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "CheckPersonNo='" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & "ReceiveFlag=" & lReceiveFlag & ","
        strSQL = strSQL & "ReceiveDate='" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "ReceivePersonNo='" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & "OverFlag=" & lOverFlag & ","
        strSQL = strSQL & "OverDate='" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "OverPersonNo='" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & "PrintFlag=" & lPrintFlag & ","
        strSQL = strSQL & "PrintDate='" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "PrintPersonNo='" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "ClassNo='" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "DepartmentNo='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "TitleObjectNo='" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "CancelNote='" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & "InvoiceType=" & lInvoiceType & ","
        strSQL = strSQL & "TransFlag=" & lTransFlag & ","
        strSQL = strSQL & "TransDate='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "AccExchRate=" & cAccExchRate & ","
        strSQL = strSQL & "EstimatePayDate='" & Format(dtEstimatePayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "TotalTaxAmount=" & cTotalTaxAmount & ","
        strSQL = strSQL & "TaxRate=" & cTaxRate & ","
        strSQL = strSQL & "VATNote='" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & "InitCurrType=" & lInitCurrType & ","
        strSQL = strSQL & "InitTotalAmount=" & cInitTotalAmount & ","
        strSQL = strSQL & "VATTypeName='" & G_objService.SB_FormatSQLString(strVATTypeName) & "',"
        strSQL = strSQL & "InvoID=" & lInvoID & ","
        strSQL = strSQL & "CheckNoteID=" & lCheckNoteID & ","
        strSQL = strSQL & "AccVoucherID=" & lAccVoucherID & ","
        strSQL = strSQL & "FinCloseFlag=" & lFinCloseFlag & ","
        strSQL = strSQL & "FinCloseDate='" & Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FinClosePersonNo='" & G_objService.SB_FormatSQLString(strFinClosePersonNo) & "',"
        strSQL = strSQL & "FinOverFlag=" & lFinOverFlag & ","
        strSQL = strSQL & "FinOverDate='" & Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' No trailing comma here, because each AccOp pair appended below starts with its own
        ' comma.
        strSQL = strSQL & "FinOverPersonNo='" & G_objService.SB_FormatSQLString(strFinOverPersonNo) & "'"
        '附加对帐签收属性
        Call CheckArray()
        For IDx = 1 To lArrayCount
            strSQL = strSQL & ",AccOp" & CStr(IDx) & "Flag=" & ArrayItem(IDx - 1).lAccOpFlag
            strSQL = strSQL & ",AccOp" & CStr(IDx) & "Date='" & Format(ArrayItem(IDx - 1).dtAccOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            strSQL = strSQL & ",AccOp" & CStr(IDx) & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(IDx - 1).strAccOpPersonNo) & "'"
        Next
        ' The key comes from lAccountID, so the object must still hold the ID it was loaded with.
        strSQL = strSQL & " Where AccountID=" & Me.lAccountID

        Return strSQL

    End Function

    Public Function GetInsertSQL() As String
        'Desc: Only for internal using
        'Assert:This function can not be called directly
        'init other parameter
        SetFlowNo()
        CheckObjectName()
        CheckDepartment()
        Dim strSQL As String
        Dim strAddField As String, strAddValue As String
        Dim IDx As Integer
        '附加对帐签收属性
        strAddField = "" : strAddValue = ""
        Call CheckArray()
        ' Column names and values for the AccOp groups are built in the same loop and appended
        ' after the fixed lists, so both stay in the same order.
        For IDx = 1 To lArrayCount
            strAddField += ",AccOp" & CStr(IDx) & "Flag,AccOp" & CStr(IDx) & "PersonNo,AccOp" & CStr(IDx) & "Date"
            strAddValue += "," & ArrayItem(IDx - 1).lAccOpFlag _
            & ",'" & G_objService.SB_FormatSQLString(ArrayItem(IDx - 1).strAccOpPersonNo) & "','" & Format(ArrayItem(IDx - 1).dtAccOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
        Next

        ' The column list and the Values list below pair one-to-one by position, so a column added
        ' to one must be added at the same place in the other. AccountID is left out because the
        ' database assigns it.
        strSQL = "Insert Into SvcAccount ("
        strSQL += "OrderBillID,"
        strSQL += "HBillID,"
        strSQL += "AccountType,"
        strSQL += "CurrencyType,"
        strSQL += "AccountObjectNo,"
        strSQL += "ObjectName,"
        strSQL += "TotalFeeAmount,"
        strSQL += "OverFeeAmount,"
        strSQL += "CreditDebitType,"
        strSQL += "AccountCode,"
        strSQL += "InvoiceCode,"
        strSQL += "CallCode,"
        strSQL += "CheckCode,"
        strSQL += "PayDayCount,"
        strSQL += "AccBillPayType,"
        strSQL += "AccountPayType,"
        strSQL += "StatusAccountType,"
        strSQL += "AccountNote,"
        strSQL += "MakingDate,"
        strSQL += "MakingPersonNo,"
        strSQL += "LatestDate,"
        strSQL += "LatestPersonNo,"
        strSQL += "CheckFlag,"
        strSQL += "CheckDate,"
        strSQL += "CheckPersonNo,"
        strSQL += "ReceiveFlag,"
        strSQL += "ReceiveDate,"
        strSQL += "ReceivePersonNo,"
        strSQL += "OverFlag,"
        strSQL += "OverDate,"
        strSQL += "OverPersonNo,"
        strSQL += "PrintFlag,"
        strSQL += "PrintDate,"
        strSQL += "PrintPersonNo,"
        strSQL += "ClassNo,"
        strSQL += "DepartmentNo,"
        strSQL += "SubAccountCode,"
        strSQL += "TitleObjectNo,"
        strSQL += "CancelNote,"
        strSQL += "InvoiceType,"
        strSQL += "TransFlag,"
        strSQL += "TransDate,"
        strSQL += "AccExchRate,"
        strSQL += "EstimatePayDate,"
        strSQL += "TotalTaxAmount,"
        strSQL += "TaxRate,"
        strSQL += "VATNote,"
        strSQL += "InitCurrType,"
        strSQL += "InitTotalAmount,"
        strSQL += "VATTypeName,"
        strSQL += "InvoID,"
        strSQL += "CheckNoteID,"
        strSQL += "AccVoucherID,"
        strSQL += "FinCloseFlag,"
        strSQL += "FinCloseDate,"
        strSQL += "FinClosePersonNo,"
        strSQL += "FinOverFlag,"
        strSQL += "FinOverDate,"
        strSQL += "FinOverPersonNo"
        strSQL += strAddField
        strSQL += ") Values("
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strObjectName) & "',"
        strSQL = strSQL & G_objService.SB_MyFormatCurrency(cTotalFeeAmount) & ","
        strSQL = strSQL & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCallCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
        strSQL = strSQL & lPayDayCount & ","
        strSQL = strSQL & lAccBillPayType & ","
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & lStatusAccountType & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strAccountNote) & "',"
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        ' LatestDate and LatestPersonNo take the current time and person from the service, as in
        ' the update.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(101) & "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL & "'" & Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCheckPersonNo) & "',"
        strSQL = strSQL & lReceiveFlag & ","
        strSQL = strSQL & "'" & Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strReceivePersonNo) & "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL & "'" & Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strOverPersonNo) & "',"
        strSQL = strSQL & lPrintFlag & ","
        strSQL = strSQL & "'" & Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strPrintPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strClassNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTitleObjectNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strCancelNote) & "',"
        strSQL = strSQL & lInvoiceType & ","
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cAccExchRate & ","
        strSQL = strSQL & "'" & Format(dtEstimatePayDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cTotalTaxAmount & ","
        strSQL = strSQL & cTaxRate & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVATNote) & "',"
        strSQL = strSQL & lInitCurrType & ","
        strSQL = strSQL & cInitTotalAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVATTypeName) & "',"
        strSQL = strSQL & lInvoID & ","
        strSQL = strSQL & lCheckNoteID & ","
        strSQL = strSQL & lAccVoucherID & ","
        strSQL = strSQL & lFinCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinClosePersonNo) & "',"
        strSQL = strSQL & lFinOverFlag & ","
        strSQL = strSQL & "'" & Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinOverPersonNo) & "'"
        strSQL += strAddValue
        strSQL += ")"

        Return strSQL

    End Function

    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)
        'Desc:
        'Input: bCopy- 是否只是Copy对象
        'Output: 将内存对象清空，不可DB操作。

        '********Define string, date and boolean data to the init value*********
        If Not bCopy Then
            lAccountType = 0
            lCurrencyType = 0
            strAccountObjectNo = ""
            strObjectName = ""
            lCreditDebitType = 0
            lAccBillPayType = 0
            ' The account pay type resets to 1, not 0.
            lAccountPayType = 1
            strDepartmentNo = ""
        End If
        ' After this the object is SYS_UNCHANGED with -1 keys and is not saveable until it is
        ' loaded or marked SYS_NEW.
        lObjStatus = SysObjStatusConstants.SYS_UNCHANGED
        lAccountID = -1
        lOrderBillID = -1
        lHBillID = -1
        cTotalFeeAmount = 0
        cOverFeeAmount = 0
        strAccountCode = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        lPayDayCount = 0
        lStatusAccountType = 0
        strAccountNote = ""
        ' Making and latest dates start at today; every other date starts at 1900-01-01. The Make
        ' methods treat any date before 1910-01-01 as empty.
        dtMakingDate = Today
        strMakingPersonNo = ""
        dtLatestDate = Today
        strLatestPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = "1900-01-01"
        strCheckPersonNo = ""
        lReceiveFlag = 0
        dtReceiveDate = "1900-01-01"
        strReceivePersonNo = ""
        lOverFlag = 0
        dtOverDate = "1900-01-01"
        strOverPersonNo = ""
        lPrintFlag = 0
        dtPrintDate = "1900-01-01"
        strPrintPersonNo = ""
        strClassNo = ""
        strSubAccountCode = ""
        strTitleObjectNo = ""
        strCancelNote = ""
        lInvoiceType = 0
        lTransFlag = 0
        dtTransDate = "1900-01-01"
        cAccExchRate = 0
        dtEstimatePayDate = "1900-01-01"
        cTotalTaxAmount = 0
        ' 1000 is the neutral tax rate: the tax formula in CheckAccountTotalFee gives
        ' Total×(1−1000/1000) = 0.
        cTaxRate = CType(1000, Decimal)
        lInitCurrType = 0
        cInitTotalAmount = 0
        strVATNote = ""
        strVATTypeName = ""
        ' Linked IDs use -1 for none, matching the checks elsewhere that look for values of 1 or
        ' more.
        lInvoID = -1
        lCheckNoteID = -1
        lAccVoucherID = -1
        lFinCloseFlag = 0
        dtFinCloseDate = "1900-01-01"
        strFinClosePersonNo = ""
        lFinOverFlag = 0
        dtFinOverDate = "1900-01-01"
        ' ArrayItem, lArrayCount, BankNo, PayAmount, PayCurrencyType and strOverChangeLog keep
        ' their values through ClearData.
        strFinOverPersonNo = ""


    End Sub

    Private Sub SetDefaultNew()
        'Desc:
        '    将对象设置为新的空白值状态

        ClearData()

    End Sub

    ''' <summary>
    ''' Only SYS_LOADED moves to SYS_CHANGED. SYS_NEW stays new, so an unsaved new object is still
    ''' inserted, and SYS_UNCHANGED stays unchanged, so edits to a cleared object alone never make
    ''' it saveable.
    ''' </summary>
    Private Sub ChangeObjStatus()
        'Desc: Change the object status
        'Call By: Change property to CHANGE_OBJECT_STATUS
        'Import: None

        Select Case lObjStatus
            Case SysObjStatusConstants.SYS_UNCHANGED
            Case SysObjStatusConstants.SYS_CHANGED
            Case SysObjStatusConstants.SYS_LOADED
                lObjStatus = SysObjStatusConstants.SYS_CHANGED
            Case SysObjStatusConstants.SYS_NO_EXISTED
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Applies one operation to the stored account lAccID. This object carries the inputs: its
    ''' note, codes, pay type, over amount, tax, bank number and pay amount feed the SQL, while the
    ''' stored row is loaded into OrderAccount. lOprate 0 is refused; in write-off mode, 1 means
    ''' full and any other nonzero value means partial.
    ''' </summary>
    Public Function OverAccount(ByVal lOprate As Integer, ByVal lAccID As Integer, _
    Optional ByRef lOperateType As Integer = 3, _
    Optional ByVal strOpDate As String = "1900-01-01", _
    Optional ByVal lVoucherID As Integer = -1) As Boolean
        'Desc: 帐单确认运作
        'Input:lOprate(1-Save,0-Cancel);lOprateType(1-对帐,2-签收,3-销帐,4-打印,5-作废)

        Dim strSQL As String = "", strLogSQL As String = ""
        Dim strNowSQL As String = "", strAppSQL As String = "", strDelAccFeeSQL As String = ""
        Dim strOpSQL As String = ""
        Dim bResult As Boolean
        Dim dtOpDate As Date
        ' OrderAccount holds the stored row, and its LoadFromDB below needs the service passed on
        ' here.
        Dim OrderAccount As New SvcAccount, bReturn As Boolean
        Dim IDx As Integer, Cnt As Integer
        OrderAccount.SetService(G_objService)

        If lOprate = 0 Then
            OverAccount = False
            strErrorMsg = "必须选择进行的操作!"
            Exit Function
        End If

        ' The carrier must be in SYS_UNCHANGED, as after New or ClearData; a loaded or edited
        ' object is refused.
        If Me.lObjStatus <> SysConst.SysObjStatusConstants.SYS_UNCHANGED Then
            OverAccount = False
            strErrorMsg = "帐单对象当前必须为新增!"
            Exit Function
        End If

        ' strOpDate must parse as a date. A date no more than one day after 1900-01-01, including
        ' the default, is replaced by the current time.
        dtOpDate = CDate(strOpDate)
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtOpDate) <= 1 Then
            dtOpDate = Now
        End If

        bResult = True
        Dim strLogTitle As String = ""
        Dim iLogType As Integer
        ' A key of 0 or less skips everything and returns False with an error message.
        If lAccID > 0 Then
            If Not OrderAccount.LoadFromDB(lAccID) Then
                strErrorMsg = "装载账单数据错误!"
                OverAccount = False
                Exit Function
            End If
            ' Only non-empty inputs are written: AccountNote is appended to the stored note after
            ' a space, and the codes replace the stored ones. Each fragment ends with a comma
            ' because strSQL follows it.
            If strAccountNote <> "" Then strNowSQL = strNowSQL & "AccountNote=AccountNote + ' " & G_objService.SB_FormatSQLString(strAccountNote) & "',"
            If strCallCode <> "" Then strNowSQL = strNowSQL & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
            If strCheckCode <> "" Then strNowSQL = strNowSQL & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
            If strInvoiceCode <> "" Then strNowSQL = strNowSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
            If strSubAccountCode <> "" Then strNowSQL = strNowSQL & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
            Select Case lOperateType
                Case 1
                    ' Types 1, 2 and 4 stamp CheckFlag, ReceiveFlag or PrintFlag with date and
                    ' current person. strAppSQL adds a condition so that a row whose flag is
                    ' already 1 is not changed again.
                    strSQL = "CheckFlag=" & lOprate & ",CheckDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAppSQL = " And CheckFlag != 1 "
                Case 2
                    strSQL = "ReceiveFlag=" & lOprate & ",ReceiveDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',ReceivePersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAppSQL = " And ReceiveFlag != 1 "
                Case 3
                    ' Write-off always stores this object's AccountPayType.
                    strNowSQL = strNowSQL & "AccountPayType=" & lAccountPayType & ","
                    If lOprate = 1 Then
                        ' Full write-off sets the stored OverFeeAmount to TotalFeeAmount, and
                        ' cOverFeeAmount becomes the remainder for the logs. A total of 500 with
                        ' 200 already written off gives 300, and a row already fully written off
                        ' gives 0.
                        strNowSQL = strNowSQL & "OverFeeAmount=TotalFeeAmount,"
                        If OrderAccount.OverFlag = 1 Then
                            cOverFeeAmount = 0
                        Else
                            cOverFeeAmount = OrderAccount.TotalFeeAmount - OrderAccount.OverFeeAmount
                        End If
                    Else
                        ' Partial write-off needs a nonzero amount and a row not already fully
                        ' written off.
                        If cOverFeeAmount = 0 Then
                            strErrorMsg = "部分销帐金额不能为零!"
                            OverAccount = False
                            Exit Function
                        End If
                        If OrderAccount.OverFlag = 1 Then
                            strErrorMsg = "已经全销，不可重复销账!"
                            OverAccount = False
                            Exit Function
                        End If
                        Dim cTmp1, cTmp2, cTmp3 As Decimal
                        ' Compares the absolute remainder with the absolute request. A total of
                        ' -500 with -200 written off leaves 300: a request of 100 passes and is
                        ' given the total's sign, -100; a request of 300 matches exactly and
                        ' switches to a full write-off; a request of 400 is refused.
                        cTmp1 = OrderAccount.TotalFeeAmount - OrderAccount.OverFeeAmount
                        cTmp2 = System.Math.Abs(cTmp1)
                        cTmp3 = System.Math.Abs(cOverFeeAmount)
                        cTmp1 = cTmp2 - cTmp3
                        If cTmp1 > 0 Then
                            If OrderAccount.TotalFeeAmount > 0 Then
                                If cOverFeeAmount < 0 Then cOverFeeAmount = -cOverFeeAmount
                            Else
                                If cOverFeeAmount > 0 Then cOverFeeAmount = -cOverFeeAmount
                            End If
                        ElseIf cTmp1 = 0 Then
                            If OrderAccount.TotalFeeAmount > 0 Then
                                If cOverFeeAmount < 0 Then cOverFeeAmount = -cOverFeeAmount
                            Else
                                If cOverFeeAmount > 0 Then cOverFeeAmount = -cOverFeeAmount
                            End If
                            'Full OverFlag
                            lOprate = 1
                        Else
                            strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                            OverAccount = False
                            Exit Function
                        End If
                        ' The signed amount is added in SQL to the stored OverFeeAmount, so -200
                        ' plus -100 gives -300.
                        strNowSQL = strNowSQL & "OverFeeAmount=" & "OverFeeAmount + " & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
                    End If
                    ' lOprate is stored as OverFlag, so a partial write-off stores the caller's
                    ' value and an exact match stores 1.
                    strSQL = "OverFlag=" & lOprate & ",OverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAppSQL = " And OverFlag != 1 "
                Case 4
                    strSQL = "PrintFlag=" & lOprate & ",PrintDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "'"
                    strAppSQL = " And PrintFlag != 1 "
                    ' A positive tax amount from this object is written together with the print
                    ' stamp.
                    If cTotalTaxAmount > 0 Then
                        strSQL = " TotalTaxAmount=" & cTotalTaxAmount & "," & strSQL
                    End If
                Case 5
                    ' Voiding replaces the fragments built above with a note recording amounts,
                    ' invoice code, time and person. It then zeroes both amounts, sets
                    ' StatusAccountType to 10 and detaches the account's fees by setting their
                    ' AccountID to -1.
                    strNowSQL = "AccountNote=RTrim(AccountNote) + ' 帐单金额:'+ Convert(varchar(10),TotalFeeAmount) + '  销帐金额:' + Convert(varchar(10),OverFeeAmount) + ' 发票号码:' + Rtrim(InvoiceCode) + '(" & Format(dtOpDate, "yyyy-MM-dd hh:mm") & " 作废人:" & G_objService.LG_GetParaStr(101) & ")',TotalFeeAmount=0,OverFeeAmount=0,"
                    strSQL = "StatusAccountType=" & 10
                    strAppSQL = " And StatusAccountType != " & 10
                    strDelAccFeeSQL = "Update SvcOrderFee Set AccountID=-1 Where AccountID=" & lAccID
                Case 6
                    ' Reversal skips the update block. ReverseAccount clears this object and saves
                    ' it as the new reversing account, so afterwards its fields describe that
                    ' account.
                    bResult = False
                    bReturn = ReverseAccount(lAccID)
            End Select

            ' 销帐
            If bResult Then
                ' One batch: the account update filtered by strAppSQL, then the fee detachment for
                ' a void.
                strOpSQL = "Update SvcAccount Set " & strNowSQL & strSQL & " Where (AccountID=" & lAccID & ")" & strAppSQL
                If Len(strDelAccFeeSQL) > 0 Then strOpSQL = strOpSQL & vbCrLf & strDelAccFeeSQL
                If Len(strLogSQL) > 0 Then strOpSQL = strOpSQL & vbCrLf & strLogSQL
                bReturn = G_objService.DB_ExecUpdateSQL(strOpSQL, False)
                Call ExecProcedure(G_objService, 2, 0, OrderAccount.OrderBillID, -1, "", "")
                Call ExecProcedure(G_objService, 80, 0, lAccID, -1, "", "")
            End If
            '日志
            If OrderAccount.OrderBillID > 0 Then Call ExecProcedure(G_objService, 1, 0, lAccID, -1, "", "")
            iLogType = 0
            ' Logs only on success, with a log type code that differs per operation.
            If bReturn Then
                Select Case lOperateType
                    Case 1
                        strLogTitle = G_objService.DB_ConstConvert(False, 1, lOprate)
                        iLogType = 100
                    Case 2
                        strLogTitle = G_objService.DB_ConstConvert(False, 1, lOprate)
                        iLogType = 101
                    Case 3
                        strLogTitle = G_objService.DB_ConstConvert(False, 46, lOprate)
                        iLogType = 102
                        ' A write-off also records a SysAccOverLog row of AccOverType 0, with the
                        ' amount signed as set above. CheckAccountTotalFee later rebuilds
                        ' OverFeeAmount as the sum of these rows' OverFee.
                        Dim OrderAcc As New SysAccOverLog
                        OrderAcc.SetService(G_objService)
                        OrderAcc.AccountID = lAccID
                        OrderAcc.VoucherID = lVoucherID
                        OrderAcc.AccOverType = 0
                        OrderAcc.OPOverDate = dtOpDate
                        OrderAcc.OverFee = cOverFeeAmount
                        OrderAcc.OverCurrType = OrderAccount.CurrencyType
                        OrderAcc.OverPayType = lAccountPayType
                        OrderAcc.OverInvoCode = strInvoiceCode
                        OrderAcc.OverCallCode = strCallCode
                        OrderAcc.OverCheckCode = strCheckCode
                        OrderAcc.OverSubAccCode = strSubAccountCode
                        OrderAcc.BankNo = strBankNo
                        OrderAcc.OverNote = strAccountNote
                        ' Without a voucher, the paid amount equals the written-off amount; with
                        ' one, it comes from this object's PayAmount. The pay currency is the
                        ' account's currency in both cases.
                        If lVoucherID < 1 Then
                            OrderAcc.PayAmount = OrderAcc.OverFee
                            OrderAcc.PayCurrencyType = OrderAcc.OverCurrType
                        Else
                            OrderAcc.PayAmount = Me.cPayAmount
                            OrderAcc.PayCurrencyType = OrderAcc.OverCurrType
                        End If
                        OrderAcc.SaveToDB()
                    Case 4
                        strLogTitle = "打印" : iLogType = 103
                    Case 5
                        strLogTitle = "作废" : iLogType = 104
                    Case 6
                        strLogTitle = "对冲帐单" : iLogType = 105
                End Select
                ' The account log and the program log take the codes and the amount from this
                ' object, not from the stored row.
                G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, iLogType, strLogTitle, strInvoiceCode, strCallCode, strCheckCode, strSubAccountCode, cOverFeeAmount, lAccountPayType, strBankNo, ""), False)
                Dim strLogString As String = strLogTitle & " Amount=" & cOverFeeAmount.ToString & " AccID=" & lAccID.ToString
                G_objService.LG_WriteToLog(strLogString, OrderAccount.OrderBillID)
            End If
        Else
            strErrorMsg = "帐单ID号不对!"
            bReturn = False
        End If
        OverAccount = bReturn

    End Function
    ''' <summary>
    ''' Rebuilds the stored totals of an account from its fees and write-off records, then
    ''' optionally deletes it when it is empty. The account is loaded for lAccID unless this object
    ''' already holds that ID in SYS_LOADED or SYS_CHANGED state, in which case the in-memory flags
    ''' are the ones checked.
    ''' </summary>
    Public Function CheckAccountTotalFee(ByVal lAccID As Integer) As Boolean
        Dim rsTmp As Recordset
        Dim dPosiAmount As Double, dNegtAmount As Double, dResultAmount As Double
        Dim iAccType As Integer, iCreditDebitType As Integer, bTmp As Boolean
        Dim iFeeCount As Integer
        Dim strSQL As String
        If lAccID <= 0 Then
            Return False
        End If
        If ((Me.lObjStatus = SysObjStatusConstants.SYS_CHANGED Or Me.lObjStatus = SysObjStatusConstants.SYS_LOADED) And Me.lAccountID = lAccID) Then
        Else
            If Not LoadFromDB(lAccID) Then
                Return False
            End If
        End If
        If Me.lAccountID > 0 Then

            rsTmp = G_objService.DB_ExecSelectSQL("Select AccountType,FeeAmount,CreditDebitType,TaxAmount From SvcOrderFee Where AccountID=" & Me.lAccountID, False)
            dPosiAmount = 0.0 : dNegtAmount = 0.0
            iFeeCount = 0
            ' Fees of the debit type add to dPosiAmount and all others to dNegtAmount, each with
            ' its stored sign.
            Do While Not rsTmp.EOF
                If rsTmp.Fields("CreditDebitType").Value = SvcCreditDebitConstants.SCD_Debit Then
                    dPosiAmount += rsTmp.Fields("FeeAmount").Value
                Else
                    dNegtAmount += rsTmp.Fields("FeeAmount").Value
                End If
                iAccType = rsTmp.Fields("AccountType").Value

                iFeeCount += 1
                rsTmp.MoveNext()
            Loop
            rsTmp.Close()
            bTmp = False
            ' Special cases keep a negative sum as it is: only negative credit fees give a credit
            ' total equal to that sum, and only negative debit fees give a debit total.
            If dPosiAmount = 0 And dNegtAmount < 0 Then
                Me.lCreditDebitType = SvcCreditDebitConstants.SCD_Credit
                Me.cTotalFeeAmount = dNegtAmount
                bTmp = True
            End If

            If dNegtAmount = 0 And dPosiAmount < 0 Then
                Me.lCreditDebitType = SvcCreditDebitConstants.SCD_Debit
                Me.cTotalFeeAmount = dPosiAmount
                bTmp = True
            End If

            If Not bTmp Then
                ' Otherwise the net of credit minus debit decides. Debit 300 and credit 100 give
                ' -200, so the type is debit with a total of 200; credit 300 and debit 100 give
                ' credit 200; no fees give credit 0.
                If dNegtAmount - dPosiAmount >= 0 Then
                    iCreditDebitType = SvcCreditDebitConstants.SCD_Credit
                Else
                    iCreditDebitType = SvcCreditDebitConstants.SCD_Debit
                End If
                dResultAmount = Math.Abs((dNegtAmount - dPosiAmount))
                Me.lCreditDebitType = iCreditDebitType
                Me.cTotalFeeAmount = G_objService.SB_MyFormatCurrency(dResultAmount)
            End If
            strSQL = "Update SvcAccount Set TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(Me.cTotalFeeAmount) & ",CreditDebitType=" & Me.lCreditDebitType & " Where AccountID=" & Me.lAccountID & vbCrLf

            ' Each following update overwrites the return value, so only the last statement run
            ' decides the result.
            CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)

            '汇总销帐金额
            strSQL = "Update SvcAccount Set OverFeeAmount=(Select ISNULL(Sum(OverFee),0) From SysAccOverLog Where AccOverType=0 And AccountID=" & Me.lAccountID & ") Where (AccountID=" & Me.lAccountID & ")"

            ' OverFeeAmount is rebuilt from the AccOverType 0 rows that OverAccount writes, and it
            ' is 0 when there are none.
            CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)

            '汇总销帐状态
            strSQL = "Update SvcAccount Set OverFlag=(CASE OverFeeAmount WHEN 0 THEN 0 ELSE CASE  TotalFeeAmount-OverFeeAmount WHEN 0 THEN 1 ELSE 2 END END) Where AccountID=" & Me.lAccountID
            ' OverFlag follows the rebuilt amounts: 0 with nothing written off, 1 when the total
            ' and the written-off amount are equal, otherwise 2.
            CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)

            ' Tax is recomputed only while the account is unprinted, as Total×(1−1000/TaxRate)
            ' rounded to 2 places. A total of 1060 at rate 1060 gives 60.00, and rate 1000 gives
            ' 0.
            strSQL = "Update SvcAccount Set TotalTaxAmount=ROUND((CASE SvcAccount.TotalFeeAmount WHEN 0 THEN 0 ELSE SvcAccount.TotalFeeAmount*(1-1/CAST(TaxRate/1000 AS FLOAT)) END),2) Where PrintFlag=0 And AccountID=" & Me.lAccountID
            CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(strSQL, False)
            '重新汇总汇率下损益
            If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(10035)) > 0 Then
                ' When system value 10035 is positive, the write-off total and flag are derived
                ' again from the fees' own written-off amounts, overriding the two updates above.
                Call CacuAccOverByFeeOver(lAccountID)
            End If
            If Val(G_objService.DB_GetSystemValue(270)) > 0 Then
                ' With system value 270 positive, an account with no fees, zero total, no flags,
                ' no status, no invoice code and no voucher is deleted. The flags are this
                ' object's fields, and the total is the one just computed.
                bTmp = lCheckFlag = 0 And lReceiveFlag = 0 And lOverFlag = 0 And lPrintFlag = 0 And lStatusAccountType = 0 And strInvoiceCode.Length = 0 And cTotalFeeAmount = 0 And iFeeCount = 0 And lAccVoucherID < 1
                If bTmp Then
                    CheckAccountTotalFee = Me.Delete(lAccountID)
                End If
            End If

        Else
            CheckAccountTotalFee = False
        End If

    End Function
    ''' <summary>
    ''' Changes an account and all its fees from one currency to another by multiplying the amounts
    ''' by lExchangeRate; a rate of 7 turns a total of 100 into 700. The account's current currency
    ''' must equal lFromType.
    ''' </summary>
    Public Function ConvertCurrencyType(ByVal lAccID As Integer, _
    ByVal lFromType As SysConst.SvcCurrencyTypeConstants, _
    ByVal lToType As SysConst.SvcCurrencyTypeConstants, _
    ByVal lExchangeRate As Decimal) As Boolean
        '帐单币制转换
        Dim strSQL As String
        If lAccID <= 0 Then
            Return False
        End If
        If ((Me.lObjStatus = SysObjStatusConstants.SYS_CHANGED Or Me.lObjStatus = SysObjStatusConstants.SYS_LOADED) And Me.lAccountID = lAccID) Then
        Else
            If Not LoadFromDB(lAccID) Then
                ConvertCurrencyType = False
                Exit Function
            End If
        End If
        If Me.lCurrencyType <> lFromType Then
            ConvertCurrencyType = False
            strErrorMsg = "源币制不对!"
            Exit Function
        End If
        '改变帐单的币制及金额
        Me.lCurrencyType = lToType
        ' In-memory fields are changed directly, without ChangeObjStatus, since the SQL below
        ' writes the same change; the object's state is left as it was.
        Me.cTotalFeeAmount = Me.cTotalFeeAmount * lExchangeRate
        Me.cOverFeeAmount = Me.cOverFeeAmount * lExchangeRate
        ' The account and its fees (unit price, fee amount and print amount) are updated in one
        ' batch.
        strSQL = "Update SvcAccount Set TotalFeeAmount=TotalFeeAmount*" & lExchangeRate & ",OverFeeAmount=OverFeeAmount*" & lExchangeRate & ",CurrencyType=" & CInt(lToType) & " Where AccountID=" & lAccID & vbCrLf
        '改变帐单下的所有费用的币制及金额
        strSQL = strSQL & "Update SvcOrderFee Set UnitPrice=UnitPrice*" & lExchangeRate & ",FeeAmount=FeeAmount*" & lExchangeRate & ",PrintAmount=PrintAmount*" & lExchangeRate & ",CurrencyType=" & CInt(lToType) & " Where AccountID=" & lAccID & vbCrLf
        ConvertCurrencyType = G_objService.DB_ExecUpdateSQL(strSQL, False)
        If Me.lOrderBillID > 0 Then
            G_objService.SV_UpdateOrderBillProfit(Me.lOrderBillID)
        End If
    End Function
    '************************************************************************
    '* 函数: CacuAccOverByFeeOver
    '* 描述: 汇总帐单下的费用汇率损益
    '* 参数: 帐单Id, 
    '* 日期: 2004-11-27
    '************************************************************************
    Private Function CacuAccOverByFeeOver(ByVal lAccID As Integer) As Boolean
        Dim rstTemp As Recordset
        If lAccID <= 0 Then
            Return False
        End If
        Dim strSQL As String
        ' OverFeeAmount becomes the absolute value of the fees' FeeOverAmount summed with
        ' credit/debit type 0 counted as negative: 50 under type 0 and 80 under type 1 give
        ' |−50+80| = 30, and no fees give 0.
        strSQL = "Update SvcAccount Set OverFeeAmount=ISNULL((Select ABS(Sum(CASE SvcOrderFee.CreditDebitType WHEN 0 THEN -FeeOverAmount ELSE FeeOverAmount END)) From SvcOrderFee Where SvcOrderFee.AccountID=SvcAccount.AccountID),0) Where AccountID=" & lAccID.ToString & vbCrLf
        ' OverFlag is 0 when either the total or the written-off amount is 0, 2 while the total
        ' exceeds the written-off amount, and otherwise 1.
        strSQL = strSQL & "Update SvcAccount Set OverFlag=CASE WHEN (TotalFeeAmount=0 Or OverFeeAmount=0) THEN 0 ELSE CASE WHEN TotalFeeAmount-OverFeeAmount>0 THEN 2 ELSE 1 END END Where AccountID=" & lAccID.ToString & vbCrLf
        ' The write-off date and person are copied from the first fee row the database returns for
        ' this account; with no fees, the third update is left out.
        rstTemp = G_objService.DB_ExecSelectSQL("Select Top 1 * from SvcOrderFee,SvcAccount where SvcAccount.AccountID=SvcOrderFee.AccountID and SvcAccount.AccountID=" & lAccID, False)
        If Not rstTemp.EOF Then
            strSQL = strSQL & "Update SvcAccount Set OverDate='" & rstTemp.Fields("FeeOverDate").Value & "',OverPersonNo='" & rstTemp.Fields("FeeOverPsnNo").Value & "' where  SvcAccount.AccountID=" & lAccID
        End If
        ' All updates run as one batch.
        CacuAccOverByFeeOver = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function
    '************************************************************************
    '* 函数: CheckAccOverPart
    '* 描述: 检查部分销帐时的金额是否在范围内
    '* 参数: 帐单号, 部分销帐金额
    '* 返回: 1-部分销帐  2-全部销帐  0-Error
    '* 日期: 2004-01-01
    '************************************************************************
    Private Function CheckAccOverPart(ByVal strAccID As Integer, ByVal cFeeAmount As Decimal) As Integer
        Dim rsTemp As Recordset, cTemp As Double
        Dim iReturn As Integer = 0
        If cFeeAmount = 0 Then
            CheckAccOverPart = 0
            strErrorMsg = "部分销帐金额不能为零!"
            Exit Function
        End If
        rsTemp = G_objService.DB_ExecSelectSQL("Select (TotalFeeAmount-OverFeeAmount) From SvcAccount Where OverFlag != 1 And AccountID=" & strAccID, False)
        If Not rsTemp.EOF Then
            cTemp = Math.Abs(G_objService.SB_MyVal(rsTemp.Fields(0).Value)) - System.Convert.ToDouble(Math.Abs(cFeeAmount))
            If cTemp > 0 Then
                iReturn = 1
            ElseIf cTemp = 0 Then
                iReturn = 2
            Else
                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                iReturn = 0
            End If
        Else
            strErrorMsg = "此帐单为已销帐或未找到!"
            iReturn = 0
        End If
        CheckAccOverPart = iReturn

    End Function
    Private Function UpdateAccAttach() As String
        'Desc: Only for internal using
        Dim strSQL As String = ""
        ' Returns an empty string for an unsaved account. Otherwise it builds an update that
        ' pushes the account's object number (only when set), type and currency onto every fee of
        ' the account.
        If Me.lAccountID > 0 Then
            strSQL = "Update SvcOrderFee Set "        '更新Sql Header的部分!!
            If strAccountObjectNo <> "" Then
                strSQL = strSQL & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
            End If

            strSQL = strSQL & "AccountType=" & Me.lAccountType & ","
            strSQL = strSQL & "CurrencyType=" & Me.lCurrencyType & ","
            strSQL = strSQL & "TaxAmount=" & cTaxRate & ""
            strSQL = strSQL & " Where AccountID=" & Me.lAccountID
        End If
        UpdateAccAttach = strSQL
    End Function
    Private Sub SetFlowNo()
        'Desc: Only for internal using
        '单号取得
        Dim strCode As String
        ' An existing code is kept, and an empty result from the generator leaves the code empty.
        If strAccountCode = "" Then
            strCode = G_objService.FL_GenerateFlowNo(10, "")
            If strCode <> "" Then
                strAccountCode = strCode
            End If
        End If
    End Sub
    Private Sub CheckObjectName()
        'Desc: Only for internal using
        If strObjectName = "" Then
            If strTitleObjectNo <> "" Then
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.TO_Class, strTitleObjectNo)
            Else
                If strAccountObjectNo <> "" Then
                    strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.TO_Class, strAccountObjectNo)
                End If
            End If
        End If
        ' OverFeeAmount is forced to match OverFlag 0 or 1; other flag values keep the amount as
        ' it is.
        If lOverFlag = 0 Then
            cOverFeeAmount = 0
        End If
        If lOverFlag = 1 Then
            cOverFeeAmount = cTotalFeeAmount
        End If

    End Sub
    Private Function DeleteAccountSQL(ByVal lKey As Integer) As String
        'Desc: Only for internal using
        'Assert:This function can not be called directly

        'init other parameter
        Dim strSQL As String
        ' Two statements in one batch, removing the account row and any fee rows still pointing at
        ' it.
        strSQL = "Delete SvcAccount Where AccountID= " & lKey & vbCrLf
        strSQL = strSQL & "Delete SvcOrderFee Where AccountID= " & lKey & vbCrLf
        DeleteAccountSQL = strSQL

    End Function
    Private Sub CheckDepartment()

        ' An empty department and an empty maker are taken from the service's current-session
        ' values. The making date is reset to today only together with the maker.
        If strDepartmentNo = "" Then strDepartmentNo = G_objService.LG_GetParaStr(100)
        If strMakingPersonNo = "" Then
            strMakingPersonNo = G_objService.LG_GetParaStr(101)
            dtMakingDate = Today
        End If
    End Sub
    Private Function GetLogString() As String
        ' Builds a pipe-separated snapshot of the loaded account for the delete log; Delete calls
        ' it before ClearData so the values are still present.
        Dim strLog As String
        'Desc: Only for internal using

        strLog = "(Delete Account) -- IDs:" & Trim(CStr(lAccountID)) & "," _
                & Trim(CStr(lOrderBillID)) & "," & Trim(CStr(lHBillID)) & "|"
        strLog = strLog & " AccountType=" & Trim(CStr(lAccountType)) & "," & Trim(CStr(lCurrencyType)) & "," & Trim(CStr(lCreditDebitType)) & "|"
        strLog = strLog + " AccountCode=" & Trim(strAccountCode) & "," & Trim(strInvoiceCode) & "," & Trim(strCallCode) & "|"
        strLog += " MakingDate=" & CStr(dtMakingDate) & "," & Trim(strMakingPersonNo) & "|"
        strLog = strLog & " Object=" & Trim(strAccountObjectNo) & "," & Trim(strObjectName) & "," _
                & Trim(strTitleObjectNo) & "|"
        strLog = strLog & " Amount=" & CStr(cTotalFeeAmount) & "," _
                & CStr(cOverFeeAmount) & "|"
        strLog = strLog & " DepNo=" & Trim(strDepartmentNo) & "," & Trim(strOverPersonNo) & "|"
        strLog = strLog & " OverFlag=" & CStr(lOverFlag) & "," & Trim(CStr(lCheckFlag)) & "," & Trim(CStr(lReceiveFlag)) & "," _
                & Trim(CStr(lPrintFlag)) & "|"
        strLog = strLog & " OverPerson=" & strOverPersonNo & "," & Trim(strCheckPersonNo) & "," _
                & Trim(strReceivePersonNo) & "," & Trim(strPrintPersonNo) & "|"
        GetLogString = strLog

    End Function
    Public Function CacuEstimatePayDay(ByVal lOrderBillID As Integer, ByVal strObjectNo As String) As Date
        '计算预计付款日-根据客户对象及分公司判断
        Dim rstAccPayDay, rstOrder As Recordset, strSql As String
        ' Returns 1900-01-01 as the empty result when the object number is empty or the bill ID is
        ' 0 or less. The bill ID parameter hides the field of the same name.
        If strObjectNo.Length = 0 Or lOrderBillID <= 0 Then
            CacuEstimatePayDay = "1900-01-01"
            Exit Function
        End If
        Dim dtRefDate As Date = "1900-01-01"
        rstOrder = G_objService.DB_ExecSelectSQL("Select ShippingDate From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString, False)
        If Not rstOrder.EOF Then
            dtRefDate = G_objService.DB_MyDate(rstOrder.Fields("ShippingDate").Value)
        End If
        rstOrder.Close()
        ' A missing shipping date, or one before 1910-01-01, also gives the empty result.
        If dtRefDate < "1910-01-01" Then
            CacuEstimatePayDay = "1900-01-01"
            Exit Function
        End If
        strSql = "Select AccPayMonType,AccCutDay,AccPayDay From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "'"
        rstAccPayDay = G_objService.DB_ExecSelectSQL(strSql, False)
        If Not rstAccPayDay.EOF Then
            ' The due date is the shipping date plus AccPayDay days, for example 30 days after
            ' shipping when AccPayDay is 30. A missing object, or an AccPayDay of 0 or less, gives
            ' the empty result.
            If G_objService.SB_MyVal(rstAccPayDay.Fields("AccPayDay").Value) > 0 Then
                CacuEstimatePayDay = DateAdd("d", G_objService.SB_MyVal(rstAccPayDay.Fields("AccPayDay").Value), dtRefDate)
            Else
                CacuEstimatePayDay = "1900-01-01"
            End If
        Else
            CacuEstimatePayDay = "1900-01-01"
        End If
        rstAccPayDay.Close()

    End Function
    ''' <summary>
    ''' Creates a new account that mirrors lAccID and copies each of its fees into it with negated
    ''' amount and unit price; the original account and fees are not changed. This object is reused
    ''' as the new account, so its previous content is lost.
    ''' </summary>
    Private Function ReverseAccount(ByVal lAccID As Integer) As Boolean
        '账单冲帐
        Dim OrigAcc As SvcAccount, bReturn As Boolean
        bReturn = True
        On Error GoTo L0
        OrigAcc = New SvcAccount
        OrigAcc.SetService(G_objService)
        If OrigAcc.LoadFromDB(lAccID) Then
            Me.ClearData()
            ' Marked SYS_NEW so that SaveToDB inserts. Only the header fields are copied, so the
            ' new account starts with zero totals and cleared flags.
            lObjStatus = SysObjStatusConstants.SYS_NEW
            lOrderBillID = OrigAcc.OrderBillID
            lHBillID = OrigAcc.HBillID
            lAccountType = OrigAcc.AccountType
            lCurrencyType = OrigAcc.CurrencyType
            strAccountObjectNo = OrigAcc.AccountObjectNo
            strTitleObjectNo = OrigAcc.TitleObjectNo
            strObjectName = OrigAcc.ObjectName
            lCreditDebitType = OrigAcc.CreditDebitType
            dtMakingDate = Today
            strMakingPersonNo = G_objService.LG_GetParaStr(101)
            strDepartmentNo = OrigAcc.DepartmentNo
            If SaveToDB() Then
                ' One SvcOrderFee instance is reused: each LoadFromDB refills it, and setting
                ' SYS_NEW turns its save into an insert of a copy.
                Dim OrderFee As New SvcOrderFee, RstTmp As Recordset
                OrderFee.SetService(G_objService)
                RstTmp = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where AccountID=" & lAccID, False)
                Do While Not RstTmp.EOF
                    If OrderFee.LoadFromDB(RstTmp.Fields("OrderFeeID").Value) Then
                        OrderFee.ObjStatus = SysConst.SysObjStatusConstants.SYS_NEW
                        ' The credit/debit type is kept while amount and price are negated, so the
                        ' copy cancels the original fee. The output, interface, voucher and
                        ' invoice links are reset to -1 so the copy starts unlinked.
                        OrderFee.FeeAmount = -OrderFee.FeeAmount
                        OrderFee.UnitPrice = -OrderFee.UnitPrice
                        OrderFee.AccountID = lAccountID
                        OrderFee.Out1ID = -1
                        OrderFee.Out2ID = -1
                        OrderFee.Out3ID = -1
                        OrderFee.Out4ID = -1
                        OrderFee.Out5ID = -1
                        OrderFee.FinInterfaceID = -1
                        OrderFee.VoucherID = -1
                        OrderFee.InvoiceID = -1
                        OrderFee.MakingDate = Today
                        OrderFee.MakingPersonNo = G_objService.LG_GetParaStr(101)
                        OrderFee.SaveToDB()
                    End If
                    RstTmp.MoveNext()
                Loop
                RstTmp.Close()
            Else
                bReturn = False
            End If
        Else
            Return False
        End If
        Return bReturn
L0:
        ' Errors are written to the debug log and reported as False; an insert done before the
        ' error stays in the database.
        G_objService.Sys_WriteDebug("ReverseAccount", Err.Description)
        Return False
    End Function
    Private Sub CheckArray()
        Dim IDx As Integer
        ' Sizes the AccOp array once, to a single group with flag 0, empty person and date
        ' 1900-01-01. Without a service nothing is allocated, so the count stays 0 and the SQL
        ' builders leave out the AccOp columns.
        If Me.lArrayCount <= 0 And Not Me.G_objService Is Nothing Then
            Me.lArrayCount = 1
            ReDim ArrayItem(Me.lArrayCount - 1)
            For IDx = 1 To Me.lArrayCount
                ArrayItem(IDx - 1).lAccOpFlag = 0
                ArrayItem(IDx - 1).strAccOpPersonNo = ""
                ArrayItem(IDx - 1).dtAccOpDate = "1900-01-01"
            Next
        End If
    End Sub
    ''' <summary>
    ''' Writes one AccOp group straight to the database for lKey, without loading or touching this
    ''' object's ArrayItem. lIndex picks the column names, so index 2 writes AccOp2Flag and needs
    ''' those columns to exist.
    ''' </summary>
    Public Function OverAccOP(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal lOver As Integer = 1, _
                              Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim strSql As String, strOpSQL As String = ""
        Dim strOpNo As String = "", strOpDte As String = ""
        If lKey < 1 Then Return False
        ' A positive lOver stamps the given person and date, or the current person and time when
        ' they are empty. A value of 0 or less clears the group to 0, an empty person and
        ' 1900-01-01.
        If lOver > 0 Then
            If strOpPersonNo = "" Then strOpNo = G_objService.LG_GetParaStr(101) Else strOpNo = strOpPersonNo
            If strOpDate = "" Then strOpDte = G_objService.SB_GetTimeNow Else strOpDte = strOpDate
        Else
            lOver = 0 : strOpNo = "" : strOpDte = "1900-01-01"
        End If
        strSql = "Update SvcAccount Set "
        strSql += "AccOp" & CStr(lIndex) & "Flag=" & CStr(lOver) & ","
        strSql += "AccOp" & CStr(lIndex) & "PersonNo='" & G_objService.SB_FormatSQLString(strOpNo) & "',"
        strSql += "AccOp" & CStr(lIndex) & "Date='" & G_objService.SB_FormatSQLString(strOpDte) & "'"
        strSql += " Where AccountID=" & CStr(lKey) & strOpSQL
        If lIndex = 1 Then
        End If
        OverAccOP = G_objService.DB_ExecUpdateSQL(strSql, False)
    End Function
    ''' <summary>
    ''' Attaches a fee to an account or detaches it, then saves the fee, logs the change and
    ''' rebuilds the account's totals through CheckAccountTotalFee, whose result is ignored. That
    ''' call loads lAccID into this object unless it already holds it, and it may delete the account
    ''' when it is left empty.
    ''' </summary>
    Public Function AddRemoveFee(ByVal bAdd As Boolean, ByVal lFeeID As Integer, ByVal lAccID As Integer) As Boolean
        Dim OrderFee As New SvcOrderFee
        OrderFee.SetService(G_objService)
        AddRemoveFee = False
        If OrderFee.LoadFromDB(lFeeID) Then
            If bAdd Then
                ' Only a fee with no account (AccountID below 0) can be attached; a fee already on
                ' an account is refused, and its current AccountID goes into the message.
                If OrderFee.AccountID < 0 Then
                    Dim iCurrType As Integer, rsTmp As Recordset
                    iCurrType = 0
                    ' The fee is converted into the target account's currency; if the account row
                    ' is missing, the target currency is 0.
                    rsTmp = G_objService.DB_ExecSelectSQL("Select CurrencyType from SvcAccount Where AccountID=" & lAccID.ToString, False)
                    If Not rsTmp.EOF Then
                        iCurrType = G_objService.SB_MyVal(rsTmp.Fields("CurrencyType").Value)
                    End If
                    OrderFee.AccountID = lAccID
                    Call OrderFee.ConvertCurrency(iCurrType, lFeeID)
                    If OrderFee.SaveToDB() Then
                        Call LogFeeAddRemove(True, lAccID, OrderFee)

                        CheckAccountTotalFee(lAccID)

                        Return True
                    Else
                        Return False
                    End If
                Else
                    strErrorMsg = "Fee Belong To Account! AccID=" & OrderFee.AccountID.ToString
                    Return False
                End If
            Else
                ' Removal acts only when the fee's AccountID is above 0. It restores the fee's
                ' initial amount and currency and sets the rate to 1.
                If OrderFee.AccountID > 0 Then
                    ' lAccID is not compared with the fee's previous AccountID; it only names the
                    ' account that is logged and recomputed.
                    OrderFee.AccountID = -1
                    OrderFee.FeeAmount = OrderFee.InitAmount
                    OrderFee.CurrencyType = OrderFee.InitCurrType
                    OrderFee.ExchangeRate = 1
                    If OrderFee.SaveToDB() Then
                        Call LogFeeAddRemove(False, lAccID, OrderFee)
                        CheckAccountTotalFee(lAccID)
                        Return True
                    Else
                        Return False
                    End If
                Else
                    strErrorMsg = "Fee Belong To Account! AccID=" & OrderFee.AccountID.ToString
                    Return False
                End If
            End If
        Else
            Me.strErrorMsg = "Fee Info Load Error!"
            Return False
        End If
    End Function
    Private Sub LogFeeAddRemove(ByVal bAdd As Boolean, ByVal lAccID As Integer, ByVal oFee As SvcOrderFee)
        ' Writes an account log entry with code 106 and the fee's amount, plus a program log line.
        ' The program line carries this object's own total and order bill as they stand before
        ' CheckAccountTotalFee runs.
        Dim strLogNote As String = ""
        If bAdd Then
            strLogNote = "Add Fee "
        Else
            strLogNote = "Remove Fee "
        End If
        strLogNote += " FeeID:" & oFee.OrderFeeID.ToString
        strLogNote += " Amount:" & oFee.FeeAmount.ToString
        strLogNote += " Curr:" & oFee.CurrencyType.ToString
        strLogNote += " CDT/DBT:" & oFee.CreditDebitType.ToString
        strLogNote += " AccType:" & oFee.AccountType.ToString

        Call G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, 106, strLogNote, "", "", "", "", oFee.FeeAmount, 0, "", ""), False)
        Dim strLogString As String = strLogNote & " Amount=" & cTotalFeeAmount.ToString & " AccID=" & lAccID.ToString
        G_objService.LG_WriteToLog(strLogString, lOrderBillID)
    End Sub
    Private Sub CheckExchRate()
        Dim strSQL As String
        ' Currency 0 always uses rate 1. For other currencies, a rate of 0 or 1 is replaced by
        ' GetDefTsExchRateNew limited to ExchDate no later than the making date; any other rate is
        ' kept as set.
        If Me.lCurrencyType = 0 Then
            Me.cAccExchRate = 1
            Exit Sub
        End If
        If Me.cAccExchRate = 0 Or Me.cAccExchRate = 1 Then
            strSQL = " And ExchDate<='" & Format(dtMakingDate, "yyyy-MM-dd") & "'"
            Me.cAccExchRate = GetDefTsExchRateNew(G_objService, Me.lCurrencyType, strSQL)
        End If
    End Sub
    ''' <summary>
    ''' Marks the stored account as financially closed, stamping the date and the current person.
    ''' The row is read into a separate instance, so this object is not changed.
    ''' </summary>
    Public Function MakeAccFinClose(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim strSQL As String
        Dim rstOrder As New SvcAccount
        rstOrder.SetService(G_objService)
        If rstOrder.LoadDataFromDB(lAccID) Then
            ' An already closed account returns False with an empty error message, which tells it
            ' apart from a load failure.
            If rstOrder.FinCloseFlag <> 0 Then
                strErrorMsg = ""
                MakeAccFinClose = False
                Exit Function
            End If
            ' Any date before 1910-01-01, such as the 1900-01-01 empty value, is replaced by the
            ' current time.
            If dtOpDate < "1910-01-01" Then
                dtOpDate = Now()
            End If
            '销帐
            strSQL = "Update SvcAccount Set FinCloseFlag=1,FinCloseDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',FinClosePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where (AccountID=" & lAccID & ")"
            If Not G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                strErrorMsg = "更新数据错误!"
                MakeAccFinClose = False
                Exit Function
            End If
            ' Runs the account procedure and, for an account on an order bill, the bill procedure,
            ' then writes an account log entry with code 120.
            Call ExecProcedure(G_objService, 80, 0, lAccID, -1, "", "")
            If rstOrder.OrderBillID > 0 Then Call ExecProcedure(G_objService, 2, 0, rstOrder.OrderBillID, -1, "", "")
            '日志
            G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, 120, "FinCloseFlag(N->Y)", "", "", "", "", 0, 0, "", ""), False)
            Return True
        End If
        strErrorMsg = "装载账单数据错误!"
        MakeAccFinClose = False
    End Function
    ''' <summary>
    ''' Same steps as MakeAccFinClose, applied to FinOverFlag, FinOverDate and FinOverPersonNo, with
    ''' the same empty-message return when the flag is already set.
    ''' </summary>
    Public Function MakeAccFinOver(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim strSQL As String
        Dim rstOrder As New SvcAccount
        rstOrder.SetService(G_objService)
        If rstOrder.LoadDataFromDB(lAccID) Then
            If rstOrder.FinOverFlag <> 0 Then
                strErrorMsg = ""
                MakeAccFinOver = False
                Exit Function
            End If
            If dtOpDate < "1910-01-01" Then
                dtOpDate = Now()
            End If
            '销帐
            strSQL = "Update SvcAccount Set FinOverFlag=1,FinOverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',FinOverPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where (AccountID=" & lAccID & ")"
            G_objService.DB_ExecUpdateSQL(strSQL, False)
            Call ExecProcedure(G_objService, 80, 0, lAccID, -1, "", "")
            If rstOrder.OrderBillID > 0 Then Call ExecProcedure(G_objService, 2, 0, rstOrder.OrderBillID, -1, "", "")
            '日志
            G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, 120, "FinOverFlag(N->Y)", "", "", "", "", 0, 0, "", ""), False)
            Return True
        End If
        strErrorMsg = "装载账单数据错误!"
        MakeAccFinOver = False
    End Function
    ''' <summary>
    ''' Marks the stored account as printed. The stored row is loaded into a separate instance for
    ''' the checks, but the invoice code and any positive tax amount written with the print stamp
    ''' come from this object.
    ''' </summary>
    Public Function MakeAccPrintFlag(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim rstAccount As New SvcAccount, strPrintSQL As String, rstTmp As Recordset, lCurrType As Integer
        rstAccount.SetService(G_objService)
        If rstAccount.LoadDataFromDB(lAccID) Then
            If rstAccount.PrintFlag <> 0 Then
                strErrorMsg = ""
                MakeAccPrintFlag = False
                Exit Function
            End If
            If dtOpDate < "1910-01-01" Then
                dtOpDate = Now()
            End If
            strPrintSQL = "Update SvcAccount Set "
            If strInvoiceCode <> "" Then strPrintSQL = strPrintSQL & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
            If cTotalTaxAmount > 0 Then
                strPrintSQL = strPrintSQL & " TotalTaxAmount=" & cTotalTaxAmount & ","
            End If
            ' The exchange rate is refreshed from SV_GetDefTsExchRate for the stored currency at
            ' print time.
            strPrintSQL = strPrintSQL & "AccExchRate=" & G_objService.SV_GetDefTsExchRate(rstAccount.CurrencyType, 0, "") & ",PrintFlag=1,PrintDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(101) & "' Where (AccountID=" & lAccID & ")"
            G_objService.DB_ExecUpdateSQL(strPrintSQL, False)
            Call ExecProcedure(G_objService, 80, 0, lAccID, -1, "", "")
            '更新工作流及费用计算
            If rstAccount.OrderBillID > 0 Then Call ExecProcedure(G_objService, 2, 0, rstAccount.OrderBillID, -1, "", "")
            '日志
            G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, 103, "PrintFlag(N->Y)", "", "", "", "", 0, 0, "", ""), False)
            '导出凭证
            If rstAccount.AccountType = 0 Then
                ' When an account of type 0 on an order bill is printed, every other account of
                ' that bill with a nonzero type that is not yet financially closed gets a rate as
                ' of dtOpDate and is closed with the same date and person.
                If rstAccount.OrderBillID > 0 Then
                    rstTmp = G_objService.DB_ExecSelectSQL("Select AccountID,CurrencyType From SvcAccount Where SvcAccount.AccountType!=0 And FinCloseFlag=0 And (SvcAccount.OrderBillID=" & rstAccount.OrderBillID & ")", False)
                    Do While Not rstTmp.EOF
                        lCurrType = G_objService.SB_MyVal(rstTmp.Fields("CurrencyType").Value)
                        strPrintSQL = "Update SvcAccount Set AccExchRate=" & G_objService.SV_GetDefTsExchRate(lCurrType, 0, dtOpDate) & ",FinCloseFlag=1,FinCloseDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',FinClosePersonNo='" & G_objService.LG_GetParaStr(101) & "' Where (AccountID=" & G_objService.SB_MyVal(rstTmp.Fields("AccountID").Value) & ")"
                        G_objService.DB_ExecUpdateSQL(strPrintSQL, False)
                        rstTmp.MoveNext()
                    Loop
                    rstTmp.Close()
                End If
            End If
            Return True
        End If
        strErrorMsg = "装载账单数据错误!"
        MakeAccPrintFlag = False

    End Function

End Class
