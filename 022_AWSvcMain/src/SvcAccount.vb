' Keeps one SvcAccount row in memory and moves it to and from the database. LoadFromDB fills the
' private fields through LoadDataFromDB, property setters move a saved object to the modified
' state, and SaveToDB then inserts or updates with SQL text built by GetInsertSQL or GetUpdateSQL.
' Alongside this load–edit–save cycle, the class runs direct SQL operations keyed by an account
' ID: check, receive, over, print, cancel and reverse in OverAccount, the finance and print flags
' in the MakeAcc functions, and fee attach or detach in AddRemoveFee. These usually read the
' target row into a second SvcAccount instance, while this instance carries the operator's inputs.
' CheckAccountTotalFee recomputes the stored totals, the over amount, the over flag and the tax
' from SvcOrderFee and SysAccOverLog rows after fees change. All database work goes through
' G_objService, which SetService assigns only when it reports a live connection.
Imports ADODB
Imports CalvoBex.SysConst

Public Class SvcAccount
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Persistence state that SaveToDB reads to choose between insert, update and no work.
    ''' ChangeObjStatus moves it from saved to modified, and the flag setters only log a change
    ''' while it is nonzero.
    ''' </summary>
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants

    ''' <summary>
    ''' Accumulates failure text. The error handlers append ErrorToString() rather than replace the
    ''' text, so a message set before a GoTo is kept and then extended.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the loaded row. ClearData sets it to -1 for "no row", and CopyFromDB sets it back to
    ''' -1 so that the next save inserts.
    ''' </summary>
    Private lAccountID As Integer

    Private lOrderBillID As Integer

    Private lHBillID As Integer

    Private lAccountType As Integer

    Private lCurrencyType As Integer

    Private strAccountObjectNo As String

    Private strTitleObjectNo As String

    Private strObjectName As String

    ''' <summary>
    ''' Account total. GetUpdateSQL may negate it for account types of 100 and above, and
    ''' CheckAccountTotalFee rebuilds it from the attached fees.
    ''' </summary>
    Private cTotalFeeAmount As Decimal

    ''' <summary>
    ''' Amount already applied against the total. Before a save, CheckObjectName forces it to 0 or
    ''' to the total according to lOverFlag. OverAccount also reuses it as the requested partial
    ''' amount and as the logged amount.
    ''' </summary>
    Private cOverFeeAmount As Decimal

    Private lCreditDebitType As Integer

    Private strAccountCode As String

    Private strInvoiceCode As String

    Private strCallCode As String

    Private strCheckCode As String

    Private lPayDayCount As Integer

    'TpaySelfTmp中的Self True为内部账目
    Private lAccBillPayType As Integer

    'AccountID True为存入帐单F InData为存入独立费用表
    Private lAccountPayType As Integer

    Private lStatusAccountType As Integer

    Private strAccountNote As String

    ''' <summary>
    ''' Besides being stored, this date is the upper limit for the exchange-rate lookup in
    ''' CheckExchRate.
    ''' </summary>
    Private dtMakingDate As Date

    Private strMakingPersonNo As String

    ''' <summary>
    ''' Both SQL builders write the current server time for LatestDate and the current user for
    ''' LatestPersonNo, so the values held here are never what gets stored.
    ''' </summary>
    Private dtLatestDate As Date

    Private strLatestPersonNo As String

    ''' <summary>
    ''' The check, receive, over, print and trans flags each append to strOverChangeLog when they
    ''' change from a nonzero value. Delete refuses any account on which one of them, or either
    ''' finance flag, is nonzero.
    ''' </summary>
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

    ''' <summary>
    ''' CheckExchRate sets this to 1 for currency type 0. For any other currency it looks up a rate
    ''' when this is 0 or 1.
    ''' </summary>
    Private cAccExchRate As Decimal

    Private dtEstimatePayDate As Date

    ''' <summary>
    ''' OverAccount (print) and MakeAccPrintFlag store this only when it is positive.
    ''' CheckAccountTotalFee recomputes it in SQL from TotalFeeAmount and TaxRate for unprinted
    ''' accounts.
    ''' </summary>
    Private cTotalTaxAmount As Decimal = 0

    ''' <summary>
    ''' Scaled so that TaxRate/1000 is the divisor in the tax formula of CheckAccountTotalFee.
    ''' ClearData starts it at 1000. SaveToDB replaces it with whatever CheckTaxRate returns before
    ''' building SQL.
    ''' </summary>
    Private cTaxRate As Decimal

    ''' <summary>
    ''' Only read by OverAccount for its logs and its SysAccOverLog record. It is not loaded, saved
    ''' or reset by ClearData, and its setter leaves ObjStatus alone.
    ''' </summary>
    Private strBankNo As String = ""

    ''' <summary>
    ''' Becomes the SysAccOverLog PayAmount when OverAccount is given a voucher ID of 1 or more;
    ''' otherwise the over amount is used.
    ''' </summary>
    Private cPayAmount As Decimal = 0

    Private lPayCurrencyType As Integer = 0

    ''' <summary>
    ''' Pending text of manual flag changes collected by the flag setters. SaveToDB writes it to the
    ''' account log on the update path and empties it only after the update succeeds.
    ''' </summary>
    Private strOverChangeLog As String = ""

    Private lInitCurrType As Integer

    Private cInitTotalAmount As Decimal

    Private strVATNote As String

    Private strVATTypeName As String

    '20080925 +
    Private lInvoID As Integer

    Private lCheckNoteID As Integer

    Private lAccVoucherID As Integer

    Private lFinCloseFlag As Integer

    Private dtFinCloseDate As Date

    Private strFinClosePersonNo As String

    Private lFinOverFlag As Integer

    Private dtFinOverDate As Date

    Private strFinOverPersonNo As String

    Private dtLockFeeDate As Date

    '认证人
#Region "Account Over Operator"
    ''' <summary>
    ''' One slot per AccOpNFlag, AccOpNPersonNo and AccOpNDate column group, where N is the
    ''' one-based slot number used in the SQL column names.
    ''' </summary>
    Private Structure TPMyOP
        Public lAccOpFlag As Integer

        Public strAccOpPersonNo As String

        Public dtAccOpDate As Date
    End Structure

    ''' <summary>
    ''' Zero-based storage behind the one-based AccOp indexers; CheckArray sizes it lazily.
    ''' </summary>
    Private ArrayItem() As TPMyOP

    ''' <summary>
    ''' Number of usable slots. It stays 0 until CheckArray runs with a service present and then
    ''' becomes 1, so only the AccOp1 columns are read, inserted and updated.
    ''' </summary>
    Private lArrayCount As Integer = 0
#End Region

    ''' <summary>
    ''' Starts as a new, empty record via ClearData. G_objService still has to be supplied through
    ''' SetService before any database call.
    ''' </summary>
    Public Sub New()
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Takes the service only when it reports a live connection; on False the previous G_objService
    ''' stays in place.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        If objSvc.DB_IsConnect = True Then
            G_objService = objSvc

            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Setting this bypasses ChangeObjStatus, so a caller can force an insert (new) or suppress the
    ''' save (saved) directly.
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
    ''' Unlike the other setters, this one does not touch ObjStatus, so assigning an ID alone does
    ''' not make SaveToDB run an update.
    ''' </summary>
    Public Property AccountID() As Integer
        Get
            Return lAccountID
        End Get
        Set(ByVal Value As Integer)
            lAccountID = Value
        End Set
    End Property

    ''' <summary>
    ''' Setters of this shape compare first and call ChangeObjStatus only on a real change, so
    ''' reassigning the same value leaves a saved object saved.
    ''' </summary>
    Public Property OrderBillID() As Integer
        Get
            Return lOrderBillID
        End Get
        Set(ByVal Value As Integer)
            If lOrderBillID <> Value Then
                lOrderBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property HBillID() As Integer
        Get
            Return lHBillID
        End Get
        Set(ByVal Value As Integer)
            If lHBillID <> Value Then
                lHBillID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountType() As Integer
        Get
            Return lAccountType
        End Get
        Set(ByVal Value As Integer)
            If lAccountType <> Value Then
                lAccountType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CurrencyType() As Integer
        Get
            Return lCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lCurrencyType <> Value Then
                lCurrencyType = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CreditDebitType() As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(ByVal Value As Integer)
            If lCreditDebitType <> Value Then
                lCreditDebitType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountCode() As String
        Get
            Return strAccountCode
        End Get
        Set(ByVal Value As String)
            If strAccountCode <> Value Then
                strAccountCode = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceCode() As String
        Get
            Return strInvoiceCode
        End Get
        Set(ByVal Value As String)
            If strInvoiceCode <> Value Then
                strInvoiceCode = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PayDayCount() As Integer
        Get
            Return lPayDayCount
        End Get
        Set(ByVal Value As Integer)
            If lPayDayCount <> Value Then
                lPayDayCount = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccBillPayType() As Integer
        Get
            Return lAccBillPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccBillPayType <> Value Then
                lAccBillPayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountPayType() As Integer
        Get
            Return lAccountPayType
        End Get
        Set(ByVal Value As Integer)
            If lAccountPayType <> Value Then
                lAccountPayType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property StatusAccountType() As Integer
        Get
            Return lStatusAccountType
        End Get
        Set(ByVal Value As Integer)
            If lStatusAccountType <> Value Then
                lStatusAccountType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccountNote() As String
        Get
            Return strAccountNote
        End Get
        Set(ByVal Value As String)
            If strAccountNote <> Value Then
                strAccountNote = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LatestDate() As Date
        Get
            Return dtLatestDate
        End Get
        Set(ByVal Value As Date)
            If dtLatestDate <> Value Then
                dtLatestDate = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: on a loaded account, CheckFlag going from 1 to 0 appends "CheckFlag Manual
    ''' Change!(1-&gt;0)" to the pending log. Going from 0 to 1 is not logged, and nothing is logged
    ''' while lObjStatus is zero.
    ''' </summary>
    Public Property CheckFlag() As Integer
        Get
            Return lCheckFlag
        End Get
        Set(ByVal Value As Integer)
            If lCheckFlag <> Value Then
                If lCheckFlag <> 0 And lObjStatus <> 0 Then
                    strOverChangeLog &= "CheckFlag Manual Change!(" & lCheckFlag.ToString & "->" & Value.ToString & ")"
                End If
                lCheckFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ReceiveFlag() As Integer
        Get
            Return lReceiveFlag
        End Get
        Set(ByVal Value As Integer)
            If lReceiveFlag <> Value Then
                If lReceiveFlag <> 0 And lObjStatus <> 0 Then
                    strOverChangeLog &= "ReceiveFlag Manual Change!(" & lReceiveFlag.ToString & "->" & Value.ToString & ")"
                End If
                lReceiveFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property OverFlag() As Integer
        Get
            Return lOverFlag
        End Get
        Set(ByVal Value As Integer)
            If lOverFlag <> Value Then
                If lOverFlag <> 0 And lObjStatus <> 0 Then
                    strOverChangeLog &= "OverFlag Manual Change!(" & lOverFlag.ToString & "->" & Value.ToString & ")"
                End If
                lOverFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property PrintFlag() As Integer
        Get
            Return lPrintFlag
        End Get
        Set(ByVal Value As Integer)
            If lPrintFlag <> Value Then
                If lPrintFlag <> 0 And lObjStatus <> 0 Then
                    strOverChangeLog &= "PrintFlag Manual Change!(" & lPrintFlag.ToString & "->" & Value.ToString & ")"
                End If
                lPrintFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property ClassNo() As String
        Get
            Return strClassNo
        End Get
        Set(ByVal Value As String)
            If strClassNo <> Value Then
                strClassNo = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' A new title object also reloads strObjectName from the object master record. That assignment
    ''' writes the field directly, so any name set earlier is replaced.
    ''' </summary>
    Public Property TitleObjectNo() As String
        Get
            Return strTitleObjectNo
        End Get
        Set(ByVal Value As String)
            If strTitleObjectNo <> Value Then
                strTitleObjectNo = Value
                Call ChangeObjStatus()
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_MTObject, strTitleObjectNo)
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property TransFlag() As Integer
        Get
            Return lTransFlag
        End Get
        Set(ByVal Value As Integer)
            If lTransFlag <> Value Then
                If lTransFlag <> 0 And lObjStatus <> 0 Then
                    strOverChangeLog &= "TransFlag Manual Change!(" & lTransFlag.ToString & "->" & Value.ToString & ")"
                End If
                lTransFlag = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoiceType() As Integer
        Get
            Return lInvoiceType
        End Get
        Set(ByVal Value As Integer)
            If lInvoiceType <> Value Then
                lInvoiceType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccExchRate() As Decimal
        Get
            Return cAccExchRate
        End Get
        Set(ByVal Value As Decimal)
            If cAccExchRate <> Value Then
                cAccExchRate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property EstimatePayDate() As Date
        Get
            Return dtEstimatePayDate
        End Get
        Set(ByVal Value As Date)
            If dtEstimatePayDate <> Value Then
                dtEstimatePayDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    'Operate Array
    Default Public Property AccOpFlag(ByVal lIdx As Integer) As Integer
        Get
            ' This is the default property, so obj(1) reads slot 1. Indices are one-based against
            ' the zero-based array. Outside 1..lArrayCount the getter reaches End Get without a
            ' Return and so yields 0.
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).lAccOpFlag
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Writes to an index outside 1..lArrayCount are silently ignored, which includes every
            ' index before CheckArray has created a slot.
            If lIdx > 0 And lIdx <= lArrayCount Then
                If ArrayItem(lIdx - 1).lAccOpFlag <> Value Then
                    ArrayItem(lIdx - 1).lAccOpFlag = Value
                    Call ChangeObjStatus()
                End If
            End If
        End Set
    End Property

    Public Property AccOpPersonNo(ByVal lIdx As Integer) As String
        Get
            ' Out-of-range indices read as an empty string.
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).strAccOpPersonNo
            End If
            Return ""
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

    Public Property AccOpDate(ByVal lIdx As Integer) As Date
        Get
            ' Out of range, this getter returns the Date type's default value, not the placeholder
            ' date that CheckArray and ClearData use.
            If lIdx > 0 And lIdx <= lArrayCount Then
                Return ArrayItem(lIdx - 1).dtAccOpDate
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

    Public Property BankNo() As String
        Get
            Return strBankNo
        End Get
        Set(ByVal Value As String)
            If strBankNo <> Value Then
                strBankNo = Value
            End If
        End Set
    End Property

    Public Property PayAmount() As Decimal
        Get
            Return cPayAmount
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
            Return lPayCurrencyType
        End Get
        Set(ByVal Value As Integer)
            If lPayCurrencyType <> Value Then
                lPayCurrencyType = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InitCurrType() As Integer
        Get
            Return lInitCurrType
        End Get
        Set(ByVal Value As Integer)
            If lInitCurrType <> Value Then
                lInitCurrType = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InitTotalAmount() As Decimal
        Get
            Return cInitTotalAmount
        End Get
        Set(ByVal Value As Decimal)
            If cInitTotalAmount <> Value Then
                cInitTotalAmount = Value
                Call ChangeObjStatus()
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
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property VATTypeName() As String
        Get
            Return strVATTypeName
        End Get
        Set(ByVal Value As String)
            If strVATTypeName <> Value Then
                strVATTypeName = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property InvoID() As Integer
        Get
            Return lInvoID
        End Get
        Set(ByVal Value As Integer)
            If lInvoID <> Value Then
                lInvoID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property CheckNoteID() As Integer
        Get
            Return lCheckNoteID
        End Get
        Set(ByVal Value As Integer)
            If lCheckNoteID <> Value Then
                lCheckNoteID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property AccVoucherID() As Integer
        Get
            Return lAccVoucherID
        End Get
        Set(ByVal Value As Integer)
            If lAccVoucherID <> Value Then
                lAccVoucherID = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinCloseFlag() As Integer
        Get
            Return lFinCloseFlag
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
            Return dtFinCloseDate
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
            Return strFinClosePersonNo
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
            Return lFinOverFlag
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
            Return dtFinOverDate
        End Get
        Set(ByVal Value As Date)
            If dtFinOverDate <> Value Then
                dtFinOverDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property LockFeeDate() As Date
        Get
            Return dtLockFeeDate
        End Get
        Set(ByVal Value As Date)
            If dtLockFeeDate <> Value Then
                dtLockFeeDate = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    Public Property FinOverPersonNo() As String
        Get
            Return strFinOverPersonNo
        End Get
        Set(ByVal Value As String)
            If strFinOverPersonNo <> Value Then
                strFinOverPersonNo = Value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads the row for lKey, or for the current AccountID when no key is given. A negative key
    ''' fails at once without touching the fields. On success the object is marked saved, so
    ''' SaveToDB does nothing until a setter changes a value. On any failure ClearData wipes the
    ''' fields, so a failed load never leaves a half-filled record.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim bReturn As Boolean
        Dim bSucess As Boolean

        ' Example: LoadFromDB() on a fresh object falls back to AccountID -1 and returns False at
        ' the next check.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then Return False

        bSucess = False
        bReturn = False

        If G_objService.DB_IsConnect() Then
            bSucess = LoadDataFromDB(lKey)

            If bSucess Then
                lAccountID = lKey
                bReturn = True
            Else
                GoTo L1
            End If
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        ' Set here because LoadDataFromDB writes the private fields directly and never changes the
        ' status itself.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved
        Return bReturn
L1:
        ' ClearData also returns lObjStatus to new and AccountID to -1.
        Call ClearData()
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Produces an unsaved copy: the row's values stay in the fields, but AccountID becomes -1 and
    ''' the status new, so the next SaveToDB inserts a fresh row. Because the loaded AccountCode is
    ''' kept, SetFlowNo will not generate a new code for the copy.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Return False
        ElseIf lKey = lAccountID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved Then
            ' The row is already loaded, so it is not read again. As on the reload path, AccountID
            ' drops to -1 and the status flips.
            lAccountID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_New

            Return True
        Else
            ' LoadFromDB runs ClearData on failure, so a failed copy leaves the object empty
            ' rather than still holding earlier values.
            If LoadFromDB(lKey) = True Then
                lAccountID = -1
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_New

                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the SQL by lObjStatus. A new object is inserted and takes the generated ID. A
    ''' modified object runs one batch that updates the account, pushes type, currency and tax rate
    ''' to its fees and adds the change log. A saved object returns True without writing. After a
    ''' successful insert or update it runs ExecProcedure with 2 for the order bill and 80 for the
    ''' account.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bReturn As Boolean

        If G_objService.DB_IsConnect() Then
            ' The exchange rate and tax rate are settled before either SQL builder runs, because
            ' both builders write cAccExchRate and cTaxRate into the statement.
            Call CheckExchRate()
            '获取现在正在用的税率	
            cTaxRate = CheckTaxRate(cTaxRate)
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_New
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID returns the new key. Any value not above zero is treated as a
                    ' failed insert, and AccountID keeps that value.
                    lAccountID = G_objService.DB_GetInsertID(strSQL, False)
                    If lAccountID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved

                        ' The insert path runs only the two procedures; unlike the update path, it
                        ' does not call SV_UpdateOrderBillProfit.
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID)
                        Call ExecProcedure(G_objService, 80, 0, lAccountID)

                        Return True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_Modify
                    ' CheckObjectName runs before GetUpdateSQL because it can change strObjectName
                    ' and cOverFeeAmount, which the UPDATE then stores. GetUpdateSQL itself may
                    ' also flip the sign and the credit/debit type.
                    Call CheckExchRate()
                    Call CheckObjectName()
                    ' The statements are joined with line breaks and sent in one DB_ExecUpdateSQL
                    ' call, so the account update, the fee update from UpdateAccAttach and the log
                    ' insert travel together.
                    strSQL = GetUpdateSQL() & vbCrLf

                    strSQL = strSQL & UpdateAccAttach()


                    ' The text log is written before the database call, so it is recorded even if
                    ' the update then fails. The pending text is cleared only after success, so a
                    ' failed save keeps it for the next attempt.
                    If strOverChangeLog.Length > 0 Then
                        strSQL = strSQL & vbCrLf & GetAccLogSQL(G_objService, lAccountID, LogTypeConstants.LOG_ChangeOverFlag, strOverChangeLog, "", "", "", "", cTotalFeeAmount)
                        Dim strLog As String = strOverChangeLog & " Amount=" & cTotalFeeAmount.ToString & " AccID=" & lAccountID.ToString
                        Call G_objService.LG_WriteToLog(strLog, lOrderBillID)
                    End If
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved
                        strOverChangeLog = ""

                        Call G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID)
                        Call ExecProcedure(G_objService, 80, 0, lAccountID)

                        Return True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing has changed since the last load or save, so no SQL is run.
                Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved
                    Return True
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
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    ''' <summary>
    ''' Deletes an account only when it has no flag set and no fee rows. It reloads the row first,
    ''' which replaces any unsaved values in this object, then tests the flags in memory and the fee
    ''' link in SvcOrderFee. After the delete it updates profit, runs ExecProcedure 2 and logs a
    ''' GetLogString summary while the loaded values are still present, then clears the object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        On Error GoTo L1
        Dim strSQL As String
        Dim bReturn As Boolean, bSucess As Boolean
        Dim objRec As ADODB.Recordset

        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            bReturn = False
            strErrorMsg = "请输入编号!"
            Return bReturn
        End If

        bSucess = False
        bReturn = False

        If G_objService.DB_IsConnect() Then
            bSucess = LoadFromDB(lKey)

            If bSucess Then
                ' Any nonzero print, check, receive, over, trans, finance-close or finance-over
                ' flag blocks the delete. This early return leaves the loaded values in the object
                ' instead of clearing them.
                If lPrintFlag <> 0 Or lCheckFlag <> 0 Or lReceiveFlag <> 0 Or lOverFlag <> 0 Or lTransFlag <> 0 Or lFinCloseFlag <> 0 Or lFinOverFlag <> 0 Then
                    strErrorMsg = "已经打印、对帐,签收、导出凭证或者销帐,不可删除!"
                    Return False
                End If

                ' Any fee row still pointing at this account blocks the delete. Fees must be
                ' detached first, for example through AddRemoveFee or the cancel operation in
                ' OverAccount.
                objRec = G_objService.DB_ExecSelectSQL("Select SvcOrderFee.OrderFeeID,SvcOrderFee.AccountID " _
                   & "from  SvcOrderFee,SvcAccount " _
                   & "where SvcOrderFee.AccountID=SvcAccount.AccountID and SvcAccount.AccountID= " & lKey)
                ' EOF on this join means no fee row references the account.
                If objRec.EOF = True Then
                    objRec.Close()
                    strSQL = DeleteAccountSQL(lKey)
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) Then
                        ' The profit update is skipped for an account with no order bill, but
                        ' ExecProcedure 2 runs in either case.
                        If lOrderBillID > 0 Then G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
                        Call ExecProcedure(G_objService, 2, 0, lOrderBillID)

                        ' GetLogString reads the fields loaded above, so it has to run before the
                        ' ClearData at the end.
                        Call G_objService.LG_WriteToLog(GetLogString(), lOrderBillID)

                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_New
                        bReturn = True
                    Else
                        strErrorMsg = "删除数据错误!"
                        GoTo L1
                    End If
                Else
                    objRec.Close()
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

        ' Reached both after a successful delete and when LoadFromDB failed (bReturn False), so
        ' the object is left empty either way.
        Call ClearData()

        Return bReturn
L1:
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    '读取符合条件活动的数据
    'AccountID,OrderBillID,AccountType,CurrencyType,AccountObjectNo,
    'TotalFeeAmount,OverFeeAmount,CreditDebitType,AccountCode,InvoiceCode,
    'CallCode,TitleObjectNo,ObjectName

    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        ' Copies every column of the matching SvcAccount row into the private fields without going
        ' through the setters, so no status change or flag logging happens. It sets neither
        ' AccountID nor ObjStatus; LoadFromDB does that afterwards. The MakeAcc functions call it
        ' directly on a fresh instance, which therefore keeps AccountID -1. A missing row returns
        ' False with the fields untouched.
        On Error GoTo L0
        Dim objRec As Recordset
        Dim bSucess As Boolean
        Dim i As Integer

        objRec = G_objService.DB_ExecSelectSQL("Select * From SvcAccount " & "Where AccountID = " & lKey)
        If objRec.EOF = True Then
            bSucess = False

            objRec.Close()
            Return bSucess
        Else
            bSucess = True
        End If

        ' SB_MyVal, SB_MyTrim and DB_MyDate convert each column value to the field's type. The
        ' column names here must match those written by GetInsertSQL and GetUpdateSQL.
        lOrderBillID = G_objService.SB_MyVal(objRec.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(objRec.Fields("HBillID").Value)
        lAccountType = G_objService.SB_MyVal(objRec.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(objRec.Fields("CurrencyType").Value)
        strAccountObjectNo = G_objService.SB_MyTrim(objRec.Fields("AccountObjectNo").Value)
        strObjectName = G_objService.SB_MyTrim(objRec.Fields("ObjectName").Value)
        cTotalFeeAmount = G_objService.SB_MyVal(objRec.Fields("TotalFeeAmount").Value)
        cOverFeeAmount = G_objService.SB_MyVal(objRec.Fields("OverFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(objRec.Fields("CreditDebitType").Value)
        strAccountCode = G_objService.SB_MyTrim(objRec.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(objRec.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(objRec.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(objRec.Fields("CheckCode").Value)
        lPayDayCount = G_objService.SB_MyVal(objRec.Fields("PayDayCount").Value)
        '20080924 Add AccountAccBillPayType & lAccountPayType
        lAccBillPayType = G_objService.SB_MyVal(objRec.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(objRec.Fields("AccountPayType").Value)

        lStatusAccountType = G_objService.SB_MyVal(objRec.Fields("StatusAccountType").Value)
        strAccountNote = G_objService.SB_MyTrim(objRec.Fields("AccountNote").Value)
        dtMakingDate = G_objService.DB_MyDate(objRec.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(objRec.Fields("MakingPersonNo").Value)

        dtLatestDate = G_objService.DB_MyDate(objRec.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(objRec.Fields("LatestPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(objRec.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(objRec.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(objRec.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(objRec.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(objRec.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(objRec.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(objRec.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(objRec.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(objRec.Fields("OverPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(objRec.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(objRec.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(objRec.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(objRec.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(objRec.Fields("DepartmentNo").Value)
        strSubAccountCode = G_objService.SB_MyTrim(objRec.Fields("SubAccountCode").Value)
        strTitleObjectNo = G_objService.SB_MyTrim(objRec.Fields("TitleObjectNo").Value)
        strCancelNote = G_objService.SB_MyTrim(objRec.Fields("CancelNote").Value)
        lInvoiceType = G_objService.SB_MyVal(objRec.Fields("InvoiceType").Value)
        lTransFlag = G_objService.SB_MyVal(objRec.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(objRec.Fields("TransDate").Value)
        cAccExchRate = G_objService.SB_MyVal(objRec.Fields("AccExchRate").Value)
        dtEstimatePayDate = G_objService.DB_MyDate(objRec.Fields("EstimatePayDate").Value)

        cTotalTaxAmount = G_objService.SB_MyVal(objRec.Fields("TotalTaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(objRec.Fields("TaxRate").Value)
        lInitCurrType = G_objService.SB_MyVal(objRec.Fields("InitCurrType").Value)
        cInitTotalAmount = G_objService.SB_MyVal(objRec.Fields("InitTotalAmount").Value)
        strVATNote = G_objService.SB_MyTrim(objRec.Fields("VATNote").Value)
        strVATTypeName = G_objService.SB_MyTrim(objRec.Fields("VATTypeName").Value)

        '20080925 +
        lInvoID = G_objService.SB_MyVal(objRec.Fields("InvoID").Value)
        lCheckNoteID = G_objService.SB_MyVal(objRec.Fields("CheckNoteID").Value)
        lAccVoucherID = G_objService.SB_MyVal(objRec.Fields("AccVoucherID").Value)
        lFinCloseFlag = G_objService.SB_MyVal(objRec.Fields("FinCloseFlag").Value)
        dtFinCloseDate = G_objService.DB_MyDate(objRec.Fields("FinCloseDate").Value)
        strFinClosePersonNo = G_objService.SB_MyTrim(objRec.Fields("FinClosePersonNo").Value)
        lFinOverFlag = G_objService.SB_MyVal(objRec.Fields("FinOverFlag").Value)
        dtFinOverDate = G_objService.DB_MyDate(objRec.Fields("FinOverDate").Value)
        strFinOverPersonNo = G_objService.SB_MyTrim(objRec.Fields("FinOverPersonNo").Value)
        dtLockFeeDate = G_objService.DB_MyDate(objRec.Fields("LockFeeDate").Value)

        'Check Array
        Call CheckArray()
        ' CheckArray guarantees at least one slot before this loop. With one slot the loop reads
        ' AccOp1Flag, AccOp1PersonNo and AccOp1Date; each extra slot would need matching AccOpN
        ' columns in the table.
        For i = 1 To lArrayCount
            ArrayItem(i - 1).lAccOpFlag = G_objService.SB_MyVal(objRec.Fields("AccOp" & CStr(i) & "Flag").Value)
            ArrayItem(i - 1).strAccOpPersonNo = G_objService.SB_MyTrim(objRec.Fields("AccOp" & CStr(i) & "PersonNo").Value)
            ArrayItem(i - 1).dtAccOpDate = G_objService.DB_MyDate(objRec.Fields("AccOp" & CStr(i) & "Date").Value)
        Next

        objRec.Close()
        Return bSucess

L0:
        ' The recordset is closed only if it was opened, since the error can occur before or after
        ' the select.
        If Not objRec Is Nothing Then
            If (objRec.State And CInt(ObjectStateEnum.adStateOpen)) <> 0 Then objRec.Close()
        End If
        strErrorMsg &= ErrorToString()
        Return False
    End Function

    '修改数据返回strSQL
    'AccountID,OrderBillID,AccountType,CurrencyType,AccountObjectNo,
    'TotalFeeAmount,OverFeeAmount,CreditDebitType,AccountCode,InvoiceCode,
    'CallCode,TitleObjectNo,ObjectName
    Private Function GetUpdateSQL() As String
        ' For account types of 100 and above, a positive total is stored as a negative amount with
        ' the opposite credit/debit type. Example: type 100, total 50 and DBT_Debit become total
        ' -50 and CDT_Credit. The fields themselves change, so a second call leaves them alone
        ' because the total is no longer positive.
        If lAccountType >= 100 Then
            If cTotalFeeAmount > 0 Then
                If lCreditDebitType = SvcCreditDebitConstants.DBT_Debit Then
                    lCreditDebitType = SvcCreditDebitConstants.CDT_Credit
                Else
                    lCreditDebitType = SvcCreditDebitConstants.DBT_Debit
                End If
                cTotalFeeAmount = -cTotalFeeAmount
            End If
        End If
        Dim strSQL As String
        Dim i As Integer

        ' Every column is written on each update, not just the changed ones, so the object must
        ' hold the full row (normally from LoadFromDB) before it is saved.
        strSQL = "Update SvcAccount Set "
        strSQL = strSQL & "OrderBillID=" & lOrderBillID & ","
        strSQL = strSQL & "HBillID=" & lHBillID & ","
        strSQL = strSQL & "AccountType=" & lAccountType & ","
        strSQL = strSQL & "CurrencyType=" & lCurrencyType & ","
        strSQL = strSQL & "AccountObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
        strSQL = strSQL & "ObjectName='" & G_objService.SB_FormatSQLString(strObjectName) & "',"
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
        ' Dates are written as "yyyy-MM-dd HH:mm:ss" text. For events that have not happened, the
        ' placeholder date from ClearData is written the same way.
        strSQL = strSQL & "MakingDate='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "MakingPersonNo='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"

        ' LatestDate and LatestPersonNo always take the server's current time and the current
        ' user, whatever the fields hold.
        strSQL = strSQL & "LatestDate='" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "LatestPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "',"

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


        '20080925 +
        'lInvoID,lAccVoucherID,lFinCloseFlag,dtFinCloseDate,strFinClosePersonNo,
        'lFinOverFlag,dtFinOverDate,strFinOverPersonNo
        strSQL = strSQL & "InvoID=" & lInvoID & ","
        strSQL = strSQL & "CheckNoteID=" & lCheckNoteID & ","
        strSQL = strSQL & "AccVoucherID=" & lAccVoucherID & ","
        strSQL = strSQL & "FinCloseFlag=" & lFinCloseFlag & ","
        strSQL = strSQL & "FinCloseDate='" & Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FinClosePersonNo='" & G_objService.SB_FormatSQLString(strFinClosePersonNo) & "',"
        strSQL = strSQL & "FinOverFlag=" & lFinOverFlag & ","
        strSQL = strSQL & "FinOverDate='" & Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "FinOverPersonNo='" & G_objService.SB_FormatSQLString(strFinOverPersonNo) & "',"
        ' The last fixed column has no trailing comma because each AccOp column that follows
        ' begins with its own comma.
        strSQL = strSQL & "LockFeeDate='" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "'"

        'Check Array
        Call CheckArray()
        For i = 1 To lArrayCount
            strSQL = strSQL & ",AccOp" & CStr(i) & "Flag=" & ArrayItem(i - 1).lAccOpFlag
            strSQL = strSQL & ",AccOp" & CStr(i) & "Date='" & Format(ArrayItem(i - 1).dtAccOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
            strSQL = strSQL & ",AccOp" & CStr(i) & "PersonNo='" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strAccOpPersonNo) & "'"
        Next

        ' With AccountID -1 the WHERE clause matches no row.
        strSQL = strSQL & " Where AccountID=" & lAccountID

        GetUpdateSQL = strSQL
    End Function

    '插入数据返回strSQL
    'AccountID,OrderBillID,AccountType,CurrencyType,AccountObjectNo,
    'TotalFeeAmount,OverFeeAmount,CreditDebitType,AccountCode,InvoiceCode,
    'CallCode,TitleObjectNo,ObjectName
    Public Function GetInsertSQL() As String
        ' Fills gaps before building the INSERT. SetFlowNo assigns an account code if none is set,
        ' CheckObjectName fills the object name and aligns cOverFeeAmount with lOverFlag, and
        ' CheckDepartment defaults the department and maker. The AccOp columns and values are
        ' collected first into strField and strData, in the same order, so they can be appended
        ' after the fixed ones.
        SetFlowNo()
        CheckObjectName()
        CheckDepartment()

        Dim strField As String, strData As String, strSQL As String
        Dim i As Integer

        strField = ""
        strData = ""
        Call CheckArray()
        For i = 1 To lArrayCount
            strField = strField & ",AccOp" & CStr(i) & "Flag,AccOp" & CStr(i) & "PersonNo,AccOp" & CStr(i) & "Date"
            strData = strData & "," & ArrayItem(i - 1).lAccOpFlag & _
            ",'" & G_objService.SB_FormatSQLString(ArrayItem(i - 1).strAccOpPersonNo) & "'" & _
            ",'" & Format(ArrayItem(i - 1).dtAccOpDate, "yyyy-MM-dd HH:mm:ss") & "'"
        Next

        ' The column list and the value list after "Values(" must keep the same order. A new field
        ' needs the same position in both, plus entries in GetUpdateSQL and LoadDataFromDB.
        strSQL = "Insert Into SvcAccount ("
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "HBillID,"
        strSQL = strSQL & "AccountType,"
        strSQL = strSQL & "CurrencyType,"
        strSQL = strSQL & "AccountObjectNo,"
        strSQL = strSQL & "ObjectName,"
        strSQL = strSQL & "TotalFeeAmount,"
        strSQL = strSQL & "OverFeeAmount,"
        strSQL = strSQL & "CreditDebitType,"
        strSQL = strSQL & "AccountCode,"
        strSQL = strSQL & "InvoiceCode,"
        strSQL = strSQL & "CallCode,"

        strSQL = strSQL & "CheckCode,"
        strSQL = strSQL & "PayDayCount,"
        strSQL = strSQL & "AccBillPayType,"
        strSQL = strSQL & "AccountPayType,"

        strSQL = strSQL & "StatusAccountType,"
        strSQL = strSQL & "AccountNote,"
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"

        strSQL = strSQL & "LatestDate,"
        strSQL = strSQL & "LatestPersonNo,"

        strSQL = strSQL & "CheckFlag,"
        strSQL = strSQL & "CheckDate,"
        strSQL = strSQL & "CheckPersonNo,"

        strSQL = strSQL & "ReceiveFlag,"
        strSQL = strSQL & "ReceiveDate,"
        strSQL = strSQL & "ReceivePersonNo,"

        strSQL = strSQL & "OverFlag,"
        strSQL = strSQL & "OverDate,"
        strSQL = strSQL & "OverPersonNo,"

        strSQL = strSQL & "PrintFlag,"
        strSQL = strSQL & "PrintDate,"
        strSQL = strSQL & "PrintPersonNo,"

        strSQL = strSQL & "ClassNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "SubAccountCode,"
        strSQL = strSQL & "TitleObjectNo,"
        strSQL = strSQL & "CancelNote,"
        strSQL = strSQL & "InvoiceType,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "AccExchRate,"
        strSQL = strSQL & "EstimatePayDate,"

        strSQL = strSQL & "TotalTaxAmount,"
        strSQL = strSQL & "TaxRate,"
        strSQL = strSQL & "VATNote,"
        strSQL = strSQL & "InitCurrType,"
        strSQL = strSQL & "InitTotalAmount,"
        strSQL = strSQL & "VATTypeName,"

        '20080925 +
        strSQL = strSQL & "InvoID,"
        strSQL = strSQL & "CheckNoteID,"
        strSQL = strSQL & "AccVoucherID,"
        strSQL = strSQL & "FinCloseFlag,"
        strSQL = strSQL & "FinCloseDate,"
        strSQL = strSQL & "FinClosePersonNo,"
        strSQL = strSQL & "FinOverFlag,"
        strSQL = strSQL & "FinOverDate,"
        strSQL = strSQL & "FinOverPersonNo,"
        strSQL = strSQL & "LockFeeDate"

        strSQL = strSQL & strField
        strSQL = strSQL & ") Values("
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

        ' As in the update, LatestDate and LatestPersonNo come from the server clock and the
        ' current user.
        strSQL = strSQL & "'" & G_objService.SB_GetTimeNow & "',"
        strSQL = strSQL & "'" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "',"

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

        '20080925 +
        strSQL = strSQL & lInvoID & ","
        strSQL = strSQL & lCheckNoteID & ","
        strSQL = strSQL & lAccVoucherID & ","
        strSQL = strSQL & lFinCloseFlag & ","
        strSQL = strSQL & "'" & Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinClosePersonNo) & "',"
        strSQL = strSQL & lFinOverFlag & ","
        strSQL = strSQL & "'" & Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strFinOverPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") & "'"

        strSQL = strSQL & strData
        strSQL = strSQL & ")"

        GetInsertSQL = strSQL
    End Function

    ''' <summary>
    ''' Resets the object to a new, unsaved record with AccountID -1. With bCopy True it keeps the
    ''' account type, currency, account object, object name, credit/debit type, both pay types and
    ''' department; the title object is cleared either way. Unset event dates get the placeholder
    ''' date, and MakingDate and LatestDate become today. strBankNo, cPayAmount, lPayCurrencyType,
    ''' strOverChangeLog and the AccOp slots are not reset.
    ''' </summary>
    Public Sub ClearData(Optional ByRef bCopy As Boolean = False)

        If bCopy = False Then
            lAccountType = 0
            lCurrencyType = 0
            strAccountObjectNo = ""
            strObjectName = ""
            ' A cleared record defaults to CDT_Credit and to an AccountPayType of 1.
            lCreditDebitType = SvcCreditDebitConstants.CDT_Credit
            lAccBillPayType = 0
            lAccountPayType = 1
            strDepartmentNo = ""
        End If

        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_New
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
        ' 1000 makes TaxRate/1000 equal 1 in the tax formula of CheckAccountTotalFee, so a fresh
        ' account computes zero tax until a rate is set.
        cTaxRate = 1000
        lInitCurrType = 0
        cInitTotalAmount = 0
        strVATNote = ""
        strVATTypeName = ""

        ' Link IDs use -1 for no link. The auto-delete test in CheckAccountTotalFee treats an
        ' AccVoucherID below 1 as unlinked.
        lInvoID = -1
        lCheckNoteID = -1
        lAccVoucherID = -1
        lFinCloseFlag = 0
        dtFinCloseDate = "1900-01-01"
        strFinClosePersonNo = ""
        lFinOverFlag = 0
        dtFinOverDate = "1900-01-01"
        strFinOverPersonNo = ""
        dtLockFeeDate = "1900-01-01"

    End Sub

    Private Sub SetDefaultNew()
        Call ClearData()
    End Sub

    ''' <summary>
    ''' Only a saved object changes, becoming modified. A new object stays new so that SaveToDB
    ''' still inserts it, and a modified or read-data object is left as it is.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_New
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_Modify
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_Saved
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.OBJ_Modify
            Case CalvoBex.SysConst.SysObjStatusConstants.OBJ_ReadData
        End Select
    End Sub

#Region "Account Update"
    ''' <summary>
    ''' Applies one operation to the stored account lAccID, using this object only to carry inputs:
    ''' note, codes, over amount, pay type, bank, pay amount and tax. lOprate is the flag value to
    ''' write; lOperateType selects check, receive, over, print, cancel or reverse. The target is
    ''' read into objAcc for its amounts and order bill. The change is one UPDATE, guarded so that a
    ''' row whose flag is already 1 is not touched.
    ''' </summary>
    Public Function OverAccount(ByVal lOprate As Integer, ByVal lAccID As Integer, Optional ByRef lOperateType As Integer = AccOpTypeConstants.ACCOP_OverClick, Optional ByVal strOpDate As String = "1900-01-01", Optional ByVal lVoucherID As Integer = -1) As Boolean

        Dim objAcc As SvcAccount
        Dim bReturn As Boolean

        Dim strField As String = "", strOpLog As String
        Dim dtTemp As Date, bUpdateAmount As Boolean
        Dim strSQL As String, strLogSQL As String = "", strModify As String = ""
        Dim strQuery2 As String = ""
        Dim strQuery3 As String = ""

        objAcc = New SvcAccount

        Call objAcc.SetService(G_objService)

        ' A zero lOprate is refused before anything is read or written.
        If lOprate = 0 Then
            OverAccount = False
            strErrorMsg = "必须选择进行的操作!"

            Exit Function
        End If


        ' The carrier object must have ObjStatus zero; any other status is refused before the
        ' target is read.
        If lObjStatus <> 0 Then
            OverAccount = False
            strErrorMsg = "帐单对象当前必须为新增!"

            Exit Function
        End If

        ' strOpDate is converted to a Date. A value no more than one day after the placeholder
        ' date, including the default argument, means "use the current time".
        dtTemp = strOpDate
        If DateDiff(DateInterval.Day, CDate("1900-01-01"), dtTemp) <= 1 Then
            dtTemp = Now
        End If

        bUpdateAmount = True

        strOpLog = ""

        'Modify SQL Includes TrueOver
        '1.Load Acc Data
        If lAccID > 0 Then
            Dim nRet1 As Integer

            ' If the load fails, objAcc holds ClearData defaults (zero amounts, OrderBillID -1),
            ' and the operation continues with those.
            If objAcc.LoadFromDB(lAccID) Then
                nRet1 = 1
            End If
            ' Only non-empty inputs are written, so a blank code keeps the stored value. The note
            ' is appended to the existing AccountNote after a space rather than replacing it.
            If strAccountNote <> "" Then
                strField = strField & "AccountNote=AccountNote + ' " & G_objService.SB_FormatSQLString(strAccountNote) & "',"
            End If

            If strCallCode <> "" Then
                strField = strField & "CallCode='" & G_objService.SB_FormatSQLString(strCallCode) & "',"
            End If

            If strCheckCode <> "" Then
                strField = strField & "CheckCode='" & G_objService.SB_FormatSQLString(strCheckCode) & "',"
            End If

            If strInvoiceCode <> "" Then
                strField = strField & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
            End If

            If strSubAccountCode <> "" Then
                strField = strField & "SubAccountCode='" & G_objService.SB_FormatSQLString(strSubAccountCode) & "',"
            End If

            Select Case lOperateType
                Case AccOpTypeConstants.ACCOP_CheckClick
                    strModify = "CheckFlag=" & lOprate & ",CheckDate='" & Format(dtTemp, "yyyy-MM-dd HH:mm:ss") & "',CheckPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "'"
                    ' The "!= 1" guard makes a repeat of an operation already marked 1 match no
                    ' row.
                    strQuery3 = " And CheckFlag != 1 "

                Case AccOpTypeConstants.ACCOP_ReceiveClick
                    strModify = "ReceiveFlag=" & lOprate & ",ReceiveDate='" & Format(dtTemp, "yyyy-MM-dd HH:mm:ss") & "',ReceivePersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "'"
                    strQuery3 = " And ReceiveFlag != 1 "

                ' A full over (lOprate 1) sets OverFeeAmount to TotalFeeAmount in SQL.
                ' cOverFeeAmount keeps only the newly covered amount, for the logs: 0 if the
                ' account was already fully over, otherwise the total minus the previous over
                ' amount. Example: total 1000 with 400 already over gives 600.
                Case AccOpTypeConstants.ACCOP_OverClick
                    strField = strField & "AccountPayType=" & lAccountPayType & ","
                    If lOprate = 1 Then
                        strField = strField & "OverFeeAmount=TotalFeeAmount,"
                        If objAcc.OverFlag = 1 Then
                            cOverFeeAmount = 0
                        Else
                            cOverFeeAmount = (objAcc.TotalFeeAmount - objAcc.OverFeeAmount)
                        End If
                    Else
                        'Part Over Check 1.Overfee Is No Zero
                        Dim cNoneOverFee As Decimal
                        Dim cTempFee As Decimal

                        ' A partial request is compared by absolute value with the remaining
                        ' amount (total minus over). Example: total 1000 with 400 over leaves 600.
                        ' A request of -200 passes and is made positive to match the total's sign;
                        ' 600 or -600 is promoted to a full over with lOprate 1; 700 is refused.
                        If cOverFeeAmount = 0 Then
                            strErrorMsg = "部分销帐金额不能为零!"
                            OverAccount = False

                            Exit Function
                        End If

                        If objAcc.OverFlag = 1 Then
                            strErrorMsg = "已经全销，不可重复销账!"
                            OverAccount = False

                            Exit Function
                        Else
                            cNoneOverFee = objAcc.TotalFeeAmount - objAcc.OverFeeAmount
                            cTempFee = Math.Abs(cNoneOverFee) - Math.Abs(cOverFeeAmount)

                            If cTempFee > 0 Then
                                If objAcc.TotalFeeAmount > 0 Then
                                    If cOverFeeAmount < 0 Then
                                        cOverFeeAmount = -cOverFeeAmount
                                    End If
                                Else
                                    If cOverFeeAmount > 0 Then
                                        cOverFeeAmount = -cOverFeeAmount
                                    End If
                                End If
                            ElseIf cTempFee = 0 Then
                                lOprate = 1
                                ' When the signs disagree, the request is flipped so that it
                                ' carries the same sign as the account total.
                                If (objAcc.TotalFeeAmount > 0) <> (cOverFeeAmount > 0) Then cOverFeeAmount = -cOverFeeAmount
                            Else
                                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                                OverAccount = False

                                Exit Function
                            End If
                        End If

                        ' Partial amounts are added in SQL to the stored OverFeeAmount rather than
                        ' written as a computed total, so the database value is the base.
                        strField = strField & "OverFeeAmount=OverFeeAmount + " & G_objService.SB_MyFormatCurrency(cOverFeeAmount) & ","
                    End If


                    ' lOprate may have been raised to 1 above, in which case an exact remaining
                    ' amount marks the account fully over.
                    strModify = "OverFlag=" & lOprate & ",OverDate='" & Format(dtTemp, "yyyy-MM-dd HH:mm:ss") & "',OverPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "'"
                    strQuery3 = " And OverFlag != 1 "

                Case AccOpTypeConstants.ACCOP_PrintClick
                    strModify = "PrintFlag=" & lOprate & ",PrintDate='" & Format(dtTemp, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "'"
                    ' Print also stores this object's tax amount when it is positive. A zero or
                    ' negative amount leaves the stored tax unchanged.
                    If cTotalTaxAmount > 0 Then
                        strModify = " TotalTaxAmount=" & cTotalTaxAmount & "," & strModify
                    End If
                    strQuery3 = " And PrintFlag != 1 "

                Case AccOpTypeConstants.ACCOP_ReSetClick
                    ' Cancel replaces strField entirely, so the codes and note gathered above are
                    ' dropped. It appends the old total, over amount, invoice code, time and user
                    ' to AccountNote, zeroes both amounts, and sets the status to
                    ' ACCSTATUS_DeleteByBusiness. Through strQuery2 it also detaches every fee of
                    ' the account by setting the fee's AccountID to -1.
                    strField = "AccountNote=RTrim(AccountNote) + ' 帐单金额:'+ Convert(varchar(10),TotalFeeAmount) + '  销帐金额:' + Convert(varchar(10),OverFeeAmount) + ' 发票号码:' + Rtrim(InvoiceCode) + '(" _
                    & Format(dtTemp, "yyyy-MM-dd hh:mm") & " 作废人:" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & ")',TotalFeeAmount=0,OverFeeAmount=0,"

                    strModify = "StatusAccountType=" & AccStatusConstants.ACCSTATUS_DeleteByBusiness
                    strQuery3 = " And StatusAccountType != " & AccStatusConstants.ACCSTATUS_DeleteByBusiness

                    strQuery2 = "Update SvcOrderFee Set AccountID=-1 Where AccountID=" & lAccID
                Case AccOpTypeConstants.ACCOP_ReverseAccount
                    'reverse account
                    bUpdateAmount = False
                    ' A reversal creates a new account instead of updating this one, so the shared
                    ' UPDATE below is skipped. ReverseAccount also replaces this object's fields
                    ' with those of the new account.
                    bReturn = ReverseAccount(lAccID)
            End Select

            If bUpdateAmount Then
                ' Example: a check with lOprate 1 on account 7 gives "Update SvcAccount Set
                ' CheckFlag=1,CheckDate='…',CheckPersonNo='…' Where (AccountID=7) And CheckFlag !=
                ' 1".
                strSQL = "Update SvcAccount Set " & strField & strModify & " Where (AccountID=" & lAccID & ")" & strQuery3

                If Len(strQuery2) > 0 Then strSQL = strSQL & vbCrLf & strQuery2
                If Len(strLogSQL) > 0 Then strSQL = strSQL & vbCrLf & strLogSQL

                bReturn = G_objService.DB_ExecUpdateSQL(strSQL, False)

                ' objAcc.OrderBillID is the value read before the update.
                Call ExecProcedure(G_objService, 2, 0, objAcc.OrderBillID)
                Call ExecProcedure(G_objService, 80, 0, lAccID)
            End If
            'Update Account OrderBillProfit
            If objAcc.OrderBillID > 0 Then
                ' ExecProcedure code 1 runs with the account ID whenever the target has an order
                ' bill, including after a reversal, and whether or not the operation succeeded.
                Call ExecProcedure(G_objService, 1, 0, lAccID)
            End If

            Dim nLogTypeNo1 As Integer = 0

            ' Log entries and the over record are written only when the operation reported
            ' success.
            If bReturn = True Then
                Select Case lOperateType
                    Case AccOpTypeConstants.ACCOP_CheckClick
                        strOpLog = G_objService.DB_ConstConvert(False, ConstTypeConstants.CONST_TrueOperate, lOprate)
                        nLogTypeNo1 = LogTypeConstants.LOG_CheckClick

                    Case AccOpTypeConstants.ACCOP_ReceiveClick
                        strOpLog = G_objService.DB_ConstConvert(False, ConstTypeConstants.CONST_TrueOperate, lOprate)
                        nLogTypeNo1 = LogTypeConstants.LOG_ReceiveClick

                    Case AccOpTypeConstants.ACCOP_OverClick
                        strOpLog = G_objService.DB_ConstConvert(False, ConstTypeConstants.CONST_CheckOverCheckFlag, lOprate)
                        nLogTypeNo1 = LogTypeConstants.LOG_PayOverChk

                        ' This SysAccOverLog row records the amount applied by this operation.
                        ' CheckAccountTotalFee later rebuilds OverFeeAmount by summing OverFee
                        ' over the account's rows with AccOverType 0, so this row feeds that
                        ' total.
                        Dim objAccOverLog As SysAccOverLog

                        objAccOverLog = New SysAccOverLog

                        objAccOverLog.SetService(G_objService)

                        objAccOverLog.AccountID = lAccID
                        objAccOverLog.VoucherID = lVoucherID
                        objAccOverLog.AccOverType = 0
                        objAccOverLog.OPOverDate = dtTemp
                        objAccOverLog.OverFee = cOverFeeAmount
                        objAccOverLog.OverCurrType = objAcc.CurrencyType
                        objAccOverLog.OverPayType = lAccountPayType
                        objAccOverLog.OverInvoCode = strInvoiceCode
                        objAccOverLog.OverCallCode = strCallCode
                        objAccOverLog.OverCheckCode = strCheckCode
                        objAccOverLog.OverSubAccCode = strSubAccountCode
                        objAccOverLog.BankNo = strBankNo
                        objAccOverLog.OverNote = strAccountNote

                        ' Without a voucher (ID below 1), the paid amount equals the over amount;
                        ' with one, the cPayAmount set on this object is used. The pay currency is
                        ' the account currency in both cases.
                        If lVoucherID < 1 Then
                            objAccOverLog.PayAmount = objAccOverLog.OverFee
                            objAccOverLog.PayCurrencyType = objAccOverLog.OverCurrType
                        Else
                            objAccOverLog.PayAmount = cPayAmount
                            objAccOverLog.PayCurrencyType = objAccOverLog.OverCurrType
                        End If

                        objAccOverLog.SaveToDB()

                    Case AccOpTypeConstants.ACCOP_PrintClick
                        strOpLog = "打印"
                        nLogTypeNo1 = LogTypeConstants.LOG_AccountPrint

                    Case AccOpTypeConstants.ACCOP_ReSetClick
                        strOpLog = "作废"
                        nLogTypeNo1 = LogTypeConstants.LOG_CancelOverChk

                    Case AccOpTypeConstants.ACCOP_ReverseAccount
                        strOpLog = "对冲帐单"
                        nLogTypeNo1 = LogTypeConstants.LOG_ReverseAccount
                End Select

                ' The account log receives cOverFeeAmount as its amount for every operation type,
                ' so non-over operations log whatever the carrier held.
                Call G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccID, nLogTypeNo1, strOpLog, strInvoiceCode, strCallCode, strCheckCode, strSubAccountCode, cOverFeeAmount, lAccountPayType, strBankNo), False)

                Dim strLog As String = strOpLog & " Amount=" & cOverFeeAmount.ToString & " AccID=" & lAccID.ToString
                Call G_objService.LG_WriteToLog(strLog, objAcc.OrderBillID)
            End If
        Else
            ' A non-positive lAccID is refused with an error message, and nothing is written.
            strErrorMsg = "帐单ID号不对!"
            bReturn = False
        End If

        Return bReturn

    End Function

    ''' <summary>
    ''' Recomputes the stored account from its fees and over log in four separate UPDATEs: total and
    ''' credit/debit type, OverFeeAmount from SysAccOverLog, OverFlag, and tax for unprinted
    ''' accounts. It reuses this object when it already holds lAccID as saved or modified; otherwise
    ''' it loads the row over this object's fields. Each UPDATE overwrites the return value, so the
    ''' result is that of the last statement, or of Delete.
    ''' </summary>
    Public Function CheckAccountTotalFee(ByVal lAccID As Integer) As Boolean
        Dim objAccRec As Recordset
        Dim SQLStr As String
        Dim cDebitFeeAmount As Double
        Dim cCreditFeeAmount As Double
        Dim cNetFeeAmount As Double
        Dim lCDType As Integer
        Dim lType As Integer
        Dim bReverse As Boolean
        Dim lCount As Integer = 0

        If lAccID <= 0 Then Return False

        If (lObjStatus = SysObjStatusConstants.OBJ_Modify Or lObjStatus = SysObjStatusConstants.OBJ_Saved) And lAccountID = lAccID Then
        Else
            If Not LoadFromDB(lAccID) Then
                Return False
            End If
        End If

        If lAccountID <= 0 Then Return False

        '直接计算帐单下属明细费用信息
        cDebitFeeAmount = 0 : cCreditFeeAmount = 0
        ' Fees whose CreditDebitType equals CDT_Credit are summed into cDebitFeeAmount and all
        ' others into cCreditFeeAmount. lCount counts the fees for the empty-account test at the
        ' end.
        objAccRec = G_objService.DB_ExecSelectSQL("Select AccountType,FeeAmount,CreditDebitType,TaxAmount From SvcOrderFee Where AccountID=" & lAccountID)
        Do While objAccRec.EOF = False
            If objAccRec.Fields("CreditDebitType").Value = SvcCreditDebitConstants.CDT_Credit Then
                cDebitFeeAmount = cDebitFeeAmount + objAccRec.Fields("FeeAmount").Value
            Else
                cCreditFeeAmount = cCreditFeeAmount + objAccRec.Fields("FeeAmount").Value
            End If

            lType = objAccRec.Fields("AccountType").Value

            lCount += 1

            objAccRec.MoveNext()
        Loop
        objAccRec.Close()

        '插入帐单时，是否在已有帐单上重算
        bReverse = False
        ' Special case: one side is empty and the other sums to a negative figure. The negative
        ' sum is kept as the total with the matching type. Example: no CDT_Credit fees and other
        ' fees totalling -80 give DBT_Debit and -80.
        If cDebitFeeAmount = 0 And cCreditFeeAmount < 0 Then
            lCreditDebitType = SvcCreditDebitConstants.DBT_Debit
            cTotalFeeAmount = cCreditFeeAmount

            bReverse = True
        End If

        If cCreditFeeAmount = 0 And cDebitFeeAmount < 0 Then
            lCreditDebitType = SvcCreditDebitConstants.CDT_Credit
            cTotalFeeAmount = cDebitFeeAmount

            bReverse = True
        End If

        '正常计算金额
        If bReverse = False Then
            ' Otherwise the total is the absolute net, and the type follows its sign. Example:
            ' cCreditFeeAmount 300 and cDebitFeeAmount 100 give DBT_Debit and 200; the other way
            ' round gives CDT_Credit and 200.
            If cCreditFeeAmount - cDebitFeeAmount >= 0 Then
                lCDType = SvcCreditDebitConstants.DBT_Debit
            Else
                lCDType = SvcCreditDebitConstants.CDT_Credit
            End If

            cNetFeeAmount = Math.Abs(cCreditFeeAmount - cDebitFeeAmount)

            lCreditDebitType = lCDType
            cTotalFeeAmount = G_objService.SB_MyFormatCurrency(cNetFeeAmount)
        End If

        '更新帐单的总费用信息
        SQLStr = "Update SvcAccount Set TotalFeeAmount=" & G_objService.SB_MyFormatCurrency(cTotalFeeAmount) & ",CreditDebitType=" & lCreditDebitType & " Where AccountID=" & lAccountID & vbCrLf
        ' Only the in-memory total and type are written here. The later updates work on database
        ' values alone, so this object's OverFeeAmount, OverFlag and TotalTaxAmount are not
        ' refreshed.
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(SQLStr, False)

        '20080925 +
        '更新账单的已核销金额(从销帐记录更新而来)
        SQLStr = "Update SvcAccount Set OverFeeAmount=(Select ISNULL(Sum(OverFee),0) From SysAccOverLog Where AccOverType=0 And AccountID=" & lAccountID & ") Where (AccountID=" & lAccountID & ")"
        ' OverFeeAmount becomes the sum of OverFee over the account's SysAccOverLog rows with
        ' AccOverType 0, or 0 when there are none.
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(SQLStr, False)

        '更新帐单的销帐状况(与上同时更新)
        SQLStr = "Update SvcAccount Set OverFlag=(CASE OverFeeAmount WHEN 0 THEN 0 ELSE CASE  TotalFeeAmount-OverFeeAmount WHEN 0 THEN 1 ELSE 2 END END) Where AccountID=" & lAccountID
        ' Example: total 500 with 200 over gives OverFlag 2, with 500 over gives 1, and with 0
        ' over gives 0. Any other nonzero difference, including an over amount larger than the
        ' total, also gives 2.
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(SQLStr, False)

        '更新帐单的总税额，只更新未带出帐单
        SQLStr = "Update SvcAccount Set TotalTaxAmount=ROUND((CASE SvcAccount.TotalFeeAmount WHEN 0 THEN 0 ELSE SvcAccount.TotalFeeAmount*(1-1/CAST(TaxRate/1000 AS FLOAT)) END),2) Where PrintFlag=0 And AccountID=" & lAccountID
        ' Tax is ROUND(total × (1 − 1/(TaxRate/1000)), 2), computed only while PrintFlag is 0 so
        ' that a printed account keeps its tax. Example: TaxRate 2000 and total 300 give 150.00;
        ' TaxRate 1000 gives 0.
        CheckAccountTotalFee = G_objService.DB_ExecUpdateSQL(SQLStr, False)

        ' When SYSPARA_FeeOverByAcc is positive, OverFeeAmount and OverFlag are computed again
        ' from the fees' own over amounts, replacing the values just derived from SysAccOverLog.
        If G_objService.SB_MyVal(G_objService.DB_GetSystemValue(SysParaConstants.SYSPARA_FeeOverByAcc)) > 0 Then
            Call CacuAccOverByFeeOver(lAccountID)
        End If

        '空帐单自动删除
        If Val(G_objService.DB_GetSystemValue(270)) > 0 Then
            ' When system value 270 is positive, an account is deleted through Delete if it has no
            ' flags, no status, no invoice code, a zero total, no fees and no voucher. The flags
            ' tested are those of the in-memory object, not the values just written.
            If lCheckFlag = 0 And lReceiveFlag = 0 And lOverFlag = 0 And lPrintFlag = 0 And lStatusAccountType = 0 And strInvoiceCode.Length = 0 And cTotalFeeAmount = 0 And lCount = 0 And lAccVoucherID < 1 Then
                CheckAccountTotalFee = Delete(lAccountID)
            End If
        End If
    End Function

    ''' <summary>
    ''' Converts an account and all of its fees from lFromType to lToType by multiplying the amounts
    ''' by lExchangeRate, both in memory and in SQL. It reloads the account unless this object
    ''' already holds it as saved or modified, and refuses when the current currency is not
    ''' lFromType. Example: rate 7 turns a total of 100 and an over amount of 20 into 700 and 140.
    ''' </summary>
    Public Function ConvertCurrencyType(ByVal lAccID As Integer, ByVal lFromType As SvcCurrencyTypeConstants, ByVal lToType As SvcCurrencyTypeConstants, ByVal lExchangeRate As Decimal) As Boolean
        Dim SQLStr As String

        If lAccID <= 0 Then Return False

        If (lObjStatus = SysObjStatusConstants.OBJ_Modify Or lObjStatus = SysObjStatusConstants.OBJ_Saved) And lAccountID = lAccID Then
        Else
            If Not LoadFromDB(lAccID) Then
                Return False
            End If
        End If

        If lCurrencyType <> lFromType Then
            ConvertCurrencyType = False
            strErrorMsg = "源币制不对!"
            Exit Function
        End If

        lCurrencyType = lToType
        ' The fields are assigned directly, so ObjStatus does not change. The database is updated
        ' by the SQL below, not through SaveToDB.
        cTotalFeeAmount = cTotalFeeAmount * lExchangeRate
        cOverFeeAmount = cOverFeeAmount * lExchangeRate

        '更新帐单的总费用信息
        SQLStr = "Update SvcAccount Set TotalFeeAmount=TotalFeeAmount*" & lExchangeRate & ",OverFeeAmount=OverFeeAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where AccountID=" & lAccID & vbCrLf
        ' The fee statement runs in the same batch as the account statement, so each fee's
        ' UnitPrice, FeeAmount and PrintAmount is multiplied by the same rate as the account
        ' amounts.
        SQLStr = SQLStr & "Update SvcOrderFee Set UnitPrice=UnitPrice*" & lExchangeRate & ",FeeAmount=FeeAmount*" & lExchangeRate & ",PrintAmount=PrintAmount*" & lExchangeRate & ",CurrencyType=" & lToType & " Where AccountID=" & lAccID & vbCrLf

        ConvertCurrencyType = G_objService.DB_ExecUpdateSQL(SQLStr, False)

        If lOrderBillID > 0 Then
            Call G_objService.SV_UpdateOrderBillProfit(lOrderBillID)
        End If
    End Function

    '根据帐单明细的销帐情况更新更新帐单的销帐情况,并返回帐单的销帐状况
    Private Function CacuAccOverByFeeOver(ByVal lAccID As Integer) As Boolean
        ' Derives the account's over state from its fees in one batch. OverFeeAmount becomes the
        ' absolute sum of FeeOverAmount, with fees of CreditDebitType 0 counted as negative.
        ' OverFlag becomes 0 when the total or the over amount is zero, 2 while something remains,
        ' and 1 otherwise. Example: one type-0 fee with 30 over and another with 100 over give
        ' ABS(-30 + 100) = 70; against a total of 70 that is OverFlag 1.
        Dim SQLStr As String
        Dim objRS As Recordset

        If lAccID <= 0 Then
            CacuAccOverByFeeOver = False
            Exit Function
        End If

        SQLStr = "Update SvcAccount Set OverFeeAmount=ISNULL((Select ABS(Sum(CASE SvcOrderFee.CreditDebitType WHEN 0 THEN -FeeOverAmount ELSE FeeOverAmount END)) From SvcOrderFee Where SvcOrderFee.AccountID=SvcAccount.AccountID),0) Where AccountID=" & lAccID.ToString & vbCrLf
        SQLStr = SQLStr & "Update SvcAccount Set OverFlag=CASE WHEN (TotalFeeAmount=0 Or OverFeeAmount=0) THEN 0 ELSE CASE WHEN TotalFeeAmount-OverFeeAmount>0 THEN 2 ELSE 1 END END Where AccountID=" & lAccID.ToString & vbCrLf

        ' If the account has any fee, the over date and person are copied from the first fee row
        ' returned; with no fees they stay unchanged.
        objRS = G_objService.DB_ExecSelectSQL("Select Top 1 * from SvcOrderFee,SvcAccount where SvcAccount.AccountID=SvcOrderFee.AccountID and SvcAccount.AccountID=" & lAccID)
        If Not objRS.EOF Then
            SQLStr = SQLStr & "Update " & _
                "SvcAccount Set OverDate='" & objRS.Fields("FeeOverDate").Value & "',OverPersonNo='" & objRS.Fields("FeeOverPsnNo").Value & "' " & _
                "where  SvcAccount.AccountID=" & lAccID
        End If

        CacuAccOverByFeeOver = G_objService.DB_ExecUpdateSQL(SQLStr, False)
    End Function

    ''' <summary>
    ''' Returns 0 for a rejected request (zero amount, account missing or already fully over, or
    ''' more than remains), 1 when the amount is below the remaining amount, and 2 when it equals
    ''' it. Both sides are compared as absolute values. Example: a remaining -600 against 200 gives
    ''' 1, and against -600 gives 2.
    ''' </summary>
    Private Function CheckAccOverPart(ByVal strAccID As Integer, ByVal cFeeAmount As Decimal) As Integer
        Dim cTempFee As Double
        Dim objRS As Recordset

        CheckAccOverPart = 0

        'Part Over Check 1.Overfee Is No Zero

        If cFeeAmount = 0 Then
            CheckAccOverPart = 0
            strErrorMsg = "部分销帐金额不能为零!"
            Exit Function
        End If

        objRS = G_objService.DB_ExecSelectSQL("Select (TotalFeeAmount-OverFeeAmount) " _
                                            & "From SvcAccount Where OverFlag != 1 And AccountID=" & strAccID)

        If Not objRS.EOF Then
            cTempFee = Math.Abs(G_objService.SB_MyVal(objRS.Fields(0).Value)) - System.Math.Abs(cFeeAmount)

            If cTempFee > 0 Then
                CheckAccOverPart = 1
            ElseIf cTempFee = 0 Then
                CheckAccOverPart = 2
            Else
                strErrorMsg = "销帐金额不对,帐单未销帐金额必须大于准备销帐金额!"
                CheckAccOverPart = 0
            End If
        Else
            strErrorMsg = "此帐单为已销帐或未找到!"
            CheckAccOverPart = 0
        End If
    End Function
#End Region

#Region "Private Function"
    ''' <summary>
    ''' Builds the SQL that pushes the account object number (only when non-empty), account type,
    ''' currency type and cTaxRate (into the TaxAmount column) down to every fee of the account. It
    ''' returns an empty string when AccountID is not positive, so SaveToDB then appends nothing.
    ''' </summary>
    Private Function UpdateAccAttach() As String
        UpdateAccAttach = ""

        If lAccountID > 0 Then
            UpdateAccAttach = "Update SvcOrderFee Set "
            If strAccountObjectNo <> "" Then
                UpdateAccAttach = UpdateAccAttach & "FeeObjectNo='" & G_objService.SB_FormatSQLString(strAccountObjectNo) & "',"
            End If
            UpdateAccAttach = UpdateAccAttach & "AccountType=" & lAccountType & ","
            UpdateAccAttach = UpdateAccAttach & "CurrencyType=" & lCurrencyType & ","
            UpdateAccAttach = UpdateAccAttach & "TaxAmount=" & cTaxRate & ""
            UpdateAccAttach = UpdateAccAttach & " Where AccountID=" & lAccountID
        End If

    End Function

    ''' <summary>
    ''' Generates an account code from the FP_Code flow only when none is set. If the generator
    ''' returns an empty string, the code stays empty.
    ''' </summary>
    Private Sub SetFlowNo()
        Dim strNewCode As String

        If strAccountCode = "" Then
            strNewCode = G_objService.FL_GenerateFlowNo(FlowTypeConstants.FP_Code, "")
            If strNewCode <> "" Then
                strAccountCode = strNewCode
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fills an empty object name from the title object first and from the account object second.
    ''' It also aligns cOverFeeAmount with lOverFlag before a save: 0 when the flag is 0, the full
    ''' total when it is 1, and unchanged for other values such as 2.
    ''' </summary>
    Private Sub CheckObjectName()
        If strObjectName = "" Then
            If strTitleObjectNo <> "" Then
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_MTObject, strTitleObjectNo)
            ElseIf strAccountObjectNo <> "" Then
                strObjectName = G_objService.MT_GetFieldContent(MaintainTypeConstants.MT_MTObject, strAccountObjectNo)
            End If
        End If

        If lOverFlag = 0 Then
            cOverFeeAmount = 0
        End If
        If lOverFlag = 1 Then
            cOverFeeAmount = cTotalFeeAmount
        End If
    End Sub

    ''' <summary>
    ''' Two DELETE statements in one batch, first the account row and then its fee rows, both keyed
    ''' by lKey.
    ''' </summary>
    Private Function DeleteAccountSQL(ByVal lKey As Integer) As String
        Dim strSQL As String

        strSQL = "Delete SvcAccount " _
            & "Where AccountID= " & lKey & vbCrLf

        strSQL = strSQL & "Delete SvcOrderFee " _
            & "Where AccountID= " & lKey & vbCrLf

        DeleteAccountSQL = strSQL
    End Function

    ''' <summary>
    ''' Defaults the department from PARA_DefDepartNo. When no maker is set, it uses the current
    ''' user with today's date; an existing maker keeps its original date.
    ''' </summary>
    Private Sub CheckDepartment()
        If strDepartmentNo = "" Then
            strDepartmentNo = G_objService.LG_GetParaStr(ParaTypeConstants.PARA_DefDepartNo)
        End If
        If strMakingPersonNo = "" Then
            strMakingPersonNo = G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo)
            dtMakingDate = Today
        End If
    End Sub

    ''' <summary>
    ''' Pipe-separated snapshot of the account's key fields for the delete log. It reads the current
    ''' fields, so it has to be built before ClearData.
    ''' </summary>
    Private Function GetLogString() As String
        Dim strLogStr As String

        strLogStr = "(Delete Account) -- IDs:" _
            & Trim(lAccountID) & "," & Trim(lOrderBillID) & "," & Trim(lHBillID) & "|" _
            & " AccountType=" & Trim(lAccountType) & "," & Trim(lCurrencyType) & "," & Trim(lCreditDebitType) & "|" _
            & " AccountCode=" & Trim(strAccountCode) & "," & Trim(strInvoiceCode) & "," & Trim(strCallCode) & "|" _
            & " MakingDate=" & dtMakingDate & "," & Trim(strMakingPersonNo) & "|" _
            & " Object=" & Trim(strAccountObjectNo) & "," & Trim(strObjectName) & "," & Trim(strTitleObjectNo) & "|" _
            & " Amount=" & cTotalFeeAmount & "," & cOverFeeAmount & "|" _
            & " DepNo=" & Trim(strDepartmentNo) & "," & Trim(strOverPersonNo) & "|" _
            & " OverFlag=" & lOverFlag & "," & Trim(lCheckFlag) & "," & Trim(lReceiveFlag) & "," & Trim(lPrintFlag) & "|" _
            & " OverPerson=" & strOverPersonNo & "," & Trim(strCheckPersonNo) & "," & Trim(strReceivePersonNo) & "," & Trim(strPrintPersonNo) & "|"

        GetLogString = strLogStr
    End Function

    ''' <summary>
    ''' Estimated pay date is the order bill's ShippingDate plus the object's AccPayDay days. Each
    ''' missing input returns the placeholder date: an empty object number, a bill ID of 0 or less,
    ''' no usable shipping date, no MTObject row, or AccPayDay of 0 or less. Example: AccPayDay 30
    ''' gives the shipping date plus 30 days. The lOrderBillID parameter hides the field of the same
    ''' name.
    ''' </summary>
    Public Function CacuEstimatePayDay(ByVal lOrderBillID As Integer, ByVal strObjectNo As String) As Date
        Dim SQLStr As String
        Dim dtShippingDate As Date
        Dim objRec As Recordset
        Dim objRS As Recordset

        If strObjectNo.Length = 0 Or lOrderBillID <= 0 Then
            CacuEstimatePayDay = "1900-01-01"
            Exit Function
        End If

        dtShippingDate = "1900-01-01"

        objRS = G_objService.DB_ExecSelectSQL("Select ShippingDate From SvcOrderBill Where OrderBillID=" & lOrderBillID.ToString)
        If Not objRS.EOF Then
            dtShippingDate = G_objService.DB_MyDate(objRS.Fields("ShippingDate").Value)
        End If
        objRS.Close()

        ' Shipping dates before the cutoff, such as the placeholder date, count as not set.
        If dtShippingDate < CDate("1910-01-01") Then
            CacuEstimatePayDay = "1900-01-01"
            Exit Function
        End If

        SQLStr = "Select AccPayMonType,AccCutDay,AccPayDay From MTObject Where ObjectNo='" & G_objService.SB_FormatSQLString(strObjectNo) & "'"

        objRec = G_objService.DB_ExecSelectSQL(SQLStr, False)

        If Not objRec.EOF Then
            If G_objService.SB_MyVal(objRec.Fields("AccPayDay").Value) > 0 Then
                CacuEstimatePayDay = DateAdd("d", G_objService.SB_MyVal(objRec.Fields("AccPayDay").Value), dtShippingDate)
            Else
                CacuEstimatePayDay = "1900-01-01"
            End If
        Else
            CacuEstimatePayDay = "1900-01-01"
        End If
        objRec.Close()
    End Function
#End Region

#Region "Account Reverse"
    'Reverse a Account
    Private Function ReverseAccount(ByVal lAccID As Integer) As Boolean
        ' Creates a new account that mirrors lAccID with negated fees. This object is cleared and
        ' given the original's order bill, bill, type, currency, objects, name, credit/debit type
        ' and department, with today's date and the current user as maker, then inserted. Each
        ' original fee is loaded into one reused SvcOrderFee, marked new, negated in amount and
        ' unit price, pointed at the new account, and saved as a new row.
        Dim objAcc As SvcAccount
        Dim objFee As SvcOrderFee
        Dim objRec As Recordset

        ' The result starts True, so a fee that fails to load or save inside the loop does not
        ' change it. Only a failed account load, a failed insert or a runtime error returns False.
        ReverseAccount = True
        On Error GoTo L0

        objAcc = New SvcAccount

        Call objAcc.SetService(G_objService)

        If objAcc.LoadFromDB(lAccID) Then
            'after reverse account,there are some items exists in account items , but now there isn't any item there
            Call ClearData()

            ' ClearData set the status to new, which is what makes the SaveToDB below insert
            ' rather than update.
            lOrderBillID = objAcc.OrderBillID

            lHBillID = objAcc.HBillID
            lAccountType = objAcc.AccountType
            lCurrencyType = objAcc.CurrencyType
            strAccountObjectNo = objAcc.AccountObjectNo
            strTitleObjectNo = objAcc.TitleObjectNo
            strObjectName = objAcc.ObjectName
            lCreditDebitType = objAcc.CreditDebitType
            dtMakingDate = Today
            strMakingPersonNo = G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo)
            strDepartmentNo = objAcc.DepartmentNo

            'Save ACC
            If SaveToDB() = True Then
                'Reverse Item
                objFee = New SvcOrderFee
                objFee.SetService(G_objService)

                ' The fee list is read by the original account ID. The new fees point to
                ' lAccountID, the key just inserted, and so never appear in this result set.
                objRec = G_objService.DB_ExecSelectSQL("Select OrderFeeID From SvcOrderFee Where AccountID=" & lAccID)
                Do While objRec.EOF = False
                    If objFee.LoadFromDB(objRec.Fields("OrderFeeID").Value) Then
                        objFee.ObjStatus = SysObjStatusConstants.OBJ_New
                        objFee.FeeAmount = -(objFee.FeeAmount)
                        objFee.UnitPrice = -objFee.UnitPrice
                        objFee.AccountID = lAccountID
                        ' Out1ID through Out5ID, FinInterfaceID, VoucherID and InvoiceID are reset
                        ' to -1, so the reversing fee carries none of the original's links.
                        objFee.Out1ID = -1
                        objFee.Out2ID = -1
                        objFee.Out3ID = -1
                        objFee.Out4ID = -1
                        objFee.Out5ID = -1
                        objFee.FinInterfaceID = -1
                        objFee.VoucherID = -1
                        objFee.InvoiceID = -1
                        objFee.MakingDate = Today
                        objFee.MakingPersonNo = G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo)
                        objFee.SaveToDB()
                    End If
                    objRec.MoveNext()
                Loop
            Else
                ReverseAccount = False
            End If
        Else
            ReverseAccount = False
            Exit Function
        End If

        Exit Function
L0:
        ' Errors go to the debug log rather than to strErrorMsg.
        Call G_objService.Sys_WriteDebug("ReverseAccount", Err.Description)
        ReverseAccount = False
    End Function
#End Region

#Region "Account Over Operator"
    ''' <summary>
    ''' Creates the AccOp slots lazily. When none exist and a service is present, it sizes the array
    ''' to one slot holding flag 0, an empty person and the placeholder date. Existing slots are
    ''' never resized or reset.
    ''' </summary>
    Private Sub CheckArray()
        If lArrayCount <= 0 And (G_objService Is Nothing) = False Then
            Dim i As Integer

            lArrayCount = 1

            ReDim ArrayItem(lArrayCount - 1)

            For i = 1 To lArrayCount
                ArrayItem(i - 1).lAccOpFlag = 0
                ArrayItem(i - 1).strAccOpPersonNo = ""
                ArrayItem(i - 1).dtAccOpDate = "1900-01-01"
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes one AccOp slot of a stored account straight to the database, without loading the row
    ''' or touching this object. With lOver above 0, the person and date default to the current user
    ''' and the server time when not given. With lOver of 0 or less, the slot is cleared to
    ''' OverFlag_No, an empty person and the placeholder date. Example: lIndex 1 and lOver 1 update
    ''' AccOp1Flag, AccOp1PersonNo and AccOp1Date.
    ''' </summary>
    Public Function OverAccOP(ByVal lKey As Integer, ByVal lIndex As Integer, Optional ByVal lOver As Integer = 1, Optional ByVal strOpPersonNo As String = "", Optional ByVal strOpDate As String = "") As Boolean
        Dim strSQL As String
        Dim strTemp As String
        Dim strPersonNoTemp As String = "", strDateTemp As String = ""

        strTemp = ""

        ' Keys below 1 return False without setting a message.
        If lKey < 1 Then
            OverAccOP = False

            Exit Function
        End If

        'Get Default PersonNo & Date
        If lOver > 0 Then
            If strOpPersonNo = "" Then
                strPersonNoTemp = G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo)
            Else
                strPersonNoTemp = strOpPersonNo
            End If
            If strOpDate = "" Then
                strDateTemp = G_objService.SB_GetTimeNow
            Else
                strDateTemp = strOpDate
            End If
        Else
            lOver = SysOverFlagConstants.OverFlag_No
            strPersonNoTemp = ""
            strDateTemp = "1900-01-01"
        End If

        strSQL = "Update SvcAccount Set "
        strSQL = strSQL & "AccOp" & CStr(lIndex) & "Flag=" & lOver & ","
        strSQL = strSQL & "AccOp" & CStr(lIndex) & "PersonNo='" & G_objService.SB_FormatSQLString(strPersonNoTemp) & "',"
        strSQL = strSQL & "AccOp" & CStr(lIndex) & "Date='" & G_objService.SB_FormatSQLString(strDateTemp) & "'"
        strSQL = strSQL & " Where AccountID=" & lKey & strTemp

        OverAccOP = G_objService.DB_ExecUpdateSQL(strSQL, False)
    End Function
#End Region

#Region "AddRemoveFee"
    ''' <summary>
    ''' Attaches (bAdd) or detaches one fee, then recomputes the account with CheckAccountTotalFee.
    ''' Adding requires the fee to be unattached; the fee takes the target account's currency (0 if
    ''' the account is not found) through ConvertCurrency before it is saved. Removing requires the
    ''' fee to be attached. The log and the recalculation both use lAccID as passed.
    ''' </summary>
    Public Function AddRemoveFee(ByVal bAdd As Boolean, ByVal lFeeID As Integer, ByVal lAccID As Integer) As Boolean
        Dim objFee As SvcOrderFee
        Dim objRec As ADODB.Recordset
        Dim bSucess As Boolean

        bSucess = False
        objFee = New SvcOrderFee
        Call objFee.SetService(G_objService)

        If objFee.LoadFromDB(lFeeID) Then
            If bAdd Then
                If objFee.AccountID < 0 Then
                    Dim lType As Integer = 0
                    objRec = G_objService.DB_ExecSelectSQL("Select CurrencyType from SvcAccount Where AccountID=" & lAccID.ToString)

                    If objRec.EOF = False Then
                        lType = G_objService.SB_MyVal(objRec.Fields("CurrencyType").Value)
                    End If

                    objFee.AccountID = lAccID

                    ' ConvertCurrency is given the account's currency so the fee matches it before
                    ' saving; with lType 0 the fee is converted to currency type 0.
                    Call objFee.ConvertCurrency(lType, lFeeID)

                    If objFee.SaveToDB() Then
                        Call LogFeeAddRemove(True, lAccID, objFee)
                        Call CheckAccountTotalFee(lAccID)
                        bSucess = True
                    Else
                        bSucess = False
                    End If
                Else
                    strErrorMsg = "Fee Belong To Account! AccID=" & objFee.AccountID.ToString
                    bSucess = False
                End If
            Else
                If objFee.AccountID > 0 Then
                    objFee.AccountID = -1
                    ' Detaching undoes the conversion: FeeAmount goes back to InitAmount and
                    ' CurrencyType to InitCurrType, with ExchangeRate set to 1.
                    objFee.FeeAmount = objFee.InitAmount
                    objFee.CurrencyType = objFee.InitCurrType
                    objFee.ExchangeRate = 1
                    If objFee.SaveToDB() Then
                        Call LogFeeAddRemove(False, lAccID, objFee)
                        Call CheckAccountTotalFee(lAccID)
                        bSucess = True
                    Else
                        bSucess = False
                    End If
                Else
                    strErrorMsg = "Fee Belong To Account! AccID=" & objFee.AccountID.ToString
                    bSucess = False
                End If
            End If
        Else
            strErrorMsg = "Fee Info Load Error!"
            bSucess = False
        End If

        AddRemoveFee = bSucess
    End Function

    ''' <summary>
    ''' Writes an account log entry carrying the fee's amount. It then writes a text log line that
    ''' adds this object's cTotalFeeAmount and is filed under this object's lOrderBillID.
    ''' </summary>
    Private Sub LogFeeAddRemove(ByVal bAdd As Boolean, ByVal lAccID As Integer, ByVal oFee As SvcOrderFee)
        Dim strLog As String = ""

        '添加日志
        If bAdd Then
            strLog = "Add Fee "
        Else
            strLog = "Remove Fee "
        End If
        strLog = strLog & " FeeID:" & oFee.OrderFeeID.ToString & " Amount:" & oFee.FeeAmount.ToString & " Curr:" & oFee.CurrencyType.ToString & " CDT/DBT:" & oFee.CreditDebitType.ToString & " AccType:" & oFee.AccountType.ToString

        G_objService.DB_ExecUpdateSQL(modSysLog.GetAccLogSQL(G_objService, lAccID, LogTypeConstants.LOG_ChangeAccFee, strLog, "", "", "", "", oFee.FeeAmount), False)

        strLog = strLog & " Amount=" & cTotalFeeAmount.ToString & " AccID=" & lAccID.ToString
        Call G_objService.LG_WriteToLog(strLog, lOrderBillID)
    End Sub
#End Region

#Region "Account ExchangeRate"

    ''' <summary>
    ''' Currency type 0 always gets rate 1. For other currencies, a rate of 0 or 1 counts as unset
    ''' and is looked up with GetDefTsExchRateNew, limited to exchange dates on or before
    ''' MakingDate's day; any other rate is kept. Example: currency 2 with rate 1 is looked up
    ''' again, while a rate of 6.5 is left alone.
    ''' </summary>
    Private Sub CheckExchRate()
        If lCurrencyType = 0 Then
            cAccExchRate = 1
        ElseIf cAccExchRate = 0 Or cAccExchRate = 1 Then
            cAccExchRate = modOrderBill.GetDefTsExchRateNew(G_objService, lCurrencyType, " And ExchDate<='" & Format(dtMakingDate, "yyyy-MM-dd") & "'")
        End If
    End Sub

#End Region

#Region "Make OperateFlags"
    ''' <summary>
    ''' Sets the finance-close flag, date and user on a stored account, runs ExecProcedure 80 for it
    ''' and 2 for its order bill, and logs the change. The account is read into a fresh instance
    ''' through LoadDataFromDB. If it is already closed, the function returns False with an empty
    ''' message. A date before the cutoff, including the placeholder, is replaced by the current
    ''' time.
    ''' </summary>
    Public Function MakeAccFinClose(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim SQLStr As String
        Dim objAccount As SvcAccount

        objAccount = New SvcAccount

        Call objAccount.SetService(G_objService)

        If objAccount.LoadDataFromDB(lAccID) Then
            If objAccount.FinCloseFlag <> 0 Then
                strErrorMsg = ""

                MakeAccFinClose = False

                Exit Function
            End If

            If dtOpDate < CDate("1910-01-01") Then
                dtOpDate = Now()
            End If

            SQLStr = "Update SvcAccount Set FinCloseFlag=1,FinCloseDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',FinClosePersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "' Where (AccountID=" & lAccID & ")"

            ' Here the UPDATE result is checked; on failure no procedure runs and nothing is
            ' logged.
            If Not G_objService.DB_ExecUpdateSQL(SQLStr, False) Then
                strErrorMsg = "更新数据错误!"
                MakeAccFinClose = False

                Exit Function
            End If

            Call ExecProcedure(G_objService, 80, 0, lAccID)
            If objAccount.OrderBillID > 0 Then
                Call ExecProcedure(G_objService, 2, 0, objAccount.OrderBillID)
            End If
            Call G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccID, LogTypeConstants.LOG_ChangeFinFlag, "FinCloseFlag(N->Y)"), False)

            MakeAccFinClose = True
        Else
            strErrorMsg = "装载账单数据错误!"
            MakeAccFinClose = False

            Exit Function
        End If
    End Function

    ''' <summary>
    ''' Same sequence as MakeAccFinClose, but for the finance-over flag. The UPDATE result is not
    ''' checked, so the procedures and the log run and True is returned regardless.
    ''' </summary>
    Public Function MakeAccFinOver(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim SQLStr As String
        Dim objAccount As SvcAccount

        objAccount = New SvcAccount

        Call objAccount.SetService(G_objService)

        If objAccount.LoadDataFromDB(lAccID) Then
            If objAccount.FinOverFlag <> 0 Then
                strErrorMsg = ""
                MakeAccFinOver = False

                Exit Function
            End If

            If dtOpDate < CDate("1910-01-01") Then
                dtOpDate = Now()
            End If

            SQLStr = "Update SvcAccount Set FinOverFlag=1,FinOverDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',FinOverPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "' Where (AccountID=" & lAccID & ")"

            G_objService.DB_ExecUpdateSQL(SQLStr, False)

            Call ExecProcedure(G_objService, 80, 0, lAccID)
            If objAccount.OrderBillID > 0 Then
                Call ExecProcedure(G_objService, 2, 0, objAccount.OrderBillID)
            End If
            Call G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccID, LogTypeConstants.LOG_ChangeFinFlag, "FinOverFlag(N->Y)"), False)

            MakeAccFinOver = True
        Else
            strErrorMsg = "装载账单数据错误!"
            MakeAccFinOver = False

            Exit Function
        End If
    End Function


    ''' <summary>
    ''' Marks a stored account printed and fixes its exchange rate from SV_GetDefTsExchRate, then
    ''' runs the procedures and logs. The invoice code and tax written come from this object, not
    ''' the loaded account. When the printed account has AccountType 0 and an order bill, every
    ''' other account of that bill with a nonzero type that is not finance-closed gets a rate for
    ''' dtOpDate and is finance-closed.
    ''' </summary>
    Public Function MakeAccPrintFlag(ByVal lAccID As Integer, ByVal dtOpDate As Date) As Boolean
        Dim SQLStr As String
        Dim objAccount As SvcAccount

        objAccount = New SvcAccount

        Call objAccount.SetService(G_objService)

        If objAccount.LoadDataFromDB(lAccID) Then
            If objAccount.PrintFlag <> 0 Then
                strErrorMsg = ""

                MakeAccPrintFlag = False

                Exit Function
            End If

            If dtOpDate < CDate("1910-01-01") Then
                dtOpDate = Now()
            End If


            SQLStr = "Update SvcAccount Set "

            ' A non-empty invoice code on this object replaces the stored one, and a positive tax
            ' amount is stored; otherwise those columns keep their values.
            If strInvoiceCode <> "" Then
                SQLStr = SQLStr & "InvoiceCode='" & G_objService.SB_FormatSQLString(strInvoiceCode) & "',"
            End If

            If cTotalTaxAmount > 0 Then
                SQLStr = SQLStr & " TotalTaxAmount=" & cTotalTaxAmount & ","
            End If
            ' This rate is requested with the account's currency and 0 but no date, while the
            ' accounts of the same bill below are given dtOpDate.
            SQLStr = SQLStr & "AccExchRate=" & G_objService.SV_GetDefTsExchRate(objAccount.CurrencyType, 0) & ",PrintFlag=1,PrintDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") & "',PrintPersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) & "' Where (AccountID=" & lAccID & ")"


            G_objService.DB_ExecUpdateSQL(SQLStr, False)

            ' 由于凭证涉及汇率，所以整重新算一次凭证汇率
            Call ExecProcedure(G_objService, 80, 0, lAccID)

            If objAccount.OrderBillID > 0 Then
                Call ExecProcedure(G_objService, 2, 0, objAccount.OrderBillID)
            End If

            Call G_objService.DB_ExecUpdateSQL(GetAccLogSQL(G_objService, lAccID, LogTypeConstants.LOG_AccountPrint, "PrintFlag(N->Y)"), False)

            '同时未出帐单的内部帐也打印，汇率可以锁入新的打印日期
            If objAccount.AccountType = 0 And objAccount.OrderBillID > 0 Then
                Dim objRS As Recordset, nCurrencyType As Integer

                ' AccountType!=0 leaves out the printed account and any other type-0 account of
                ' the bill. FinCloseFlag=0 skips accounts that are already closed.
                objRS = G_objService.DB_ExecSelectSQL("Select AccountID,CurrencyType From SvcAccount Where SvcAccount.AccountType!=0 And FinCloseFlag=0 And (SvcAccount.OrderBillID=" & objAccount.OrderBillID & ")")
                Do While Not objRS.EOF
                    nCurrencyType = G_objService.SB_MyVal(objRS.Fields("CurrencyType").Value)

                    SQLStr = "Update SvcAccount Set AccExchRate=" & G_objService.SV_GetDefTsExchRate(nCurrencyType, 0, dtOpDate) _
                        & ",FinCloseFlag=1,FinCloseDate='" & Format(dtOpDate, "yyyy-MM-dd HH:mm:ss") _
                        & "',FinClosePersonNo='" & G_objService.LG_GetParaStr(ParaTypeConstants.PARA_ExUserNo) _
                        & "' Where (AccountID=" & G_objService.SB_MyVal(objRS.Fields("AccountID").Value) & ")"

                    G_objService.DB_ExecUpdateSQL(SQLStr, False)

                    objRS.MoveNext()
                Loop
            End If

            MakeAccPrintFlag = True
        Else
            strErrorMsg = "装载账单数据错误!"
            MakeAccPrintFlag = False

            Exit Function
        End If
    End Function

#End Region

End Class
