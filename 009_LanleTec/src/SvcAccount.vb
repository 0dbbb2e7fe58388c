''' <summary>
''' Data object for one SvcAccount row. It holds every column in a field, tracks its status through
''' ObjStatus, and reads and writes through the service stored by SetService. Fields set through
''' properties mark a loaded object as changed; fields set inside the class do not.
''' </summary>
Public Class SvcAccount
    Inherits CalvoBex.SysBaseCargo

    ''' <summary>
    ''' Status life cycle: New until inserted, Ready after a load or save, Change after a property
    ''' edit on a Ready object, then Ready again after an update.
    ''' </summary>
    Dim lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Failure texts are appended here and never cleared by this class.
    ''' </summary>
    Dim strErrorMsg As String

    ''' <summary>
    ''' Table key. It is -1 while the object has no stored row.
    ''' </summary>
    Dim lAccountID As Integer
    ''' <summary>
    ''' OrderBillID heads a run of columns whose order is repeated in LoadDataFromDB, ClearData,
    ''' GetUpdateSQL and GetInsertSQL. Keeping a new column at the same position in all four makes
    ''' them easy to compare side by side.
    ''' </summary>
    Dim lOrderBillID As Integer
    Dim lHBillID As Integer
    Dim lAccountType As Integer
    Dim lCurrencyType As Integer
    Dim strAccountObjectNo As String
    Dim strObjectName As String
    ''' <summary>
    ''' Decimal fields hold exact base-ten values, so amounts such as 0.1 are kept without the
    ''' binary rounding a Double would add. Any rounding happens only when the SQL text is built.
    ''' </summary>
    Dim cTotalFeeAmount As Decimal
    Dim cOverFeeAmount As Decimal
    Dim lCreditDebitType As Integer
    Dim strAccountCode As String
    Dim strInvoiceCode As String
    Dim strCallCode As String
    Dim strCheckCode As String
    Dim lPayDayCount As Integer
    Dim lAccBillPayType As Integer
    Dim lAccountPayType As Integer
    Dim lStatusAccountType As Integer
    Dim strAccountNote As String
    ''' <summary>
    ''' Date fields carry both date and time. The SQL builders keep the time only to the whole
    ''' second.
    ''' </summary>
    Dim dtMakingDate As Date
    Dim strMakingPersonNo As String
    Dim dtLatestDate As Date
    Dim strLatestPersonNo As String
    Dim lCheckFlag As Integer
    Dim dtCheckDate As Date
    Dim strCheckPersonNo As String
    Dim lReceiveFlag As Integer
    Dim dtReceiveDate As Date
    Dim strReceivePersonNo As String
    Dim lOverFlag As Integer
    Dim dtOverDate As Date
    Dim strOverPersonNo As String
    Dim lPrintFlag As Integer
    Dim dtPrintDate As Date
    Dim strPrintPersonNo As String
    Dim strClassNo As String
    Dim strDepartmentNo As String
    Dim strSubAccountCode As String
    Dim strTitleObjectNo As String
    Dim strCancelNote As String
    Dim lInvoiceType As Integer
    Dim lTransFlag As Integer
    Dim dtTransDate As Date
    ''' <summary>
    ''' AccExchRate is kept apart from ExchangeRate, InitExchangeRate and USDExchangeRate. Each is
    ''' read, set and written on its own, and nothing in this class links their values.
    ''' </summary>
    Dim cAccExchRate As Decimal
    Dim dtEstimatePayDate As Date
    Dim lAccOP1Flag As Integer
    Dim dtAccOP1Date As Date
    Dim strAccOP1PersonNo As String
    Dim cTotalTaxAmount As Decimal
    Dim cTaxRate As Decimal
    Dim lInitCurrType As Integer
    Dim cInitTotalAmount As Decimal
    Dim strVATNote As String
    Dim strVATTypeName As String
    Dim lAccInnerType As Integer
    Dim strFeeDesc As String
    Dim lVoucherCode As Integer
    ''' <summary>
    ''' InvoID and OldInvoID are separate link fields. Both start at -1, and setting one never
    ''' touches the other.
    ''' </summary>
    Dim lInvoID As Integer
    Dim lFinCloseFlag As Integer
    Dim dtFinCloseDate As Date
    Dim strFinClosePersonNo As String
    Dim lFinOverFlag As Integer
    Dim dtFinOverDate As Date
    Dim strFinOverPersonNo As String
    Dim lAccVoucherID As Integer
    Dim lCheckNoteID As Integer
    Dim cCheckAmount As Decimal
    Dim lTruckBillID As Integer
    Dim lCarBillID As Integer
    Dim strFeeObjectNo As String
    Dim cUnit As Decimal
    Dim cUnitPrice As Decimal
    Dim cExchangeRate As Decimal
    Dim cCustomTaxRate As Decimal
    Dim cTaxAmount As Decimal
    Dim strPrintFeeName As String
    Dim lUnitType As Integer
    Dim cInitAmount As Decimal
    Dim cInitExchangeRate As Decimal
    Dim lDistributeType As Integer
    Dim strOverNote As String
    Dim cPrintAmount As Decimal
    Dim strSectionNo As String
    Dim lCheckNoteID2 As Integer
    Dim cTaxFeeAmount As Decimal
    Dim lUnitCount As Integer
    Dim lReceivable As Integer
    Dim lPayable As Integer
    Dim cNoTaxFeeAmount As Decimal
    Dim lTaxMoney As Integer
    Dim strFeeChkCode As String
    Dim lOverFee As Integer
    Dim cTotalProfit As Decimal
    Dim cIncomeRMB As Decimal
    Dim cCostRMB As Decimal
    Dim cProfitRMB As Decimal
    Dim cUSDExchangeRate As Decimal
    Dim cIncomeUSD As Decimal
    Dim cCostUSD As Decimal
    Dim cProfitUSD As Decimal
    Dim lProfitID As Integer
    Dim lConfirmFlag As Integer
    Dim dtConfirmDate As Date
    Dim strConfirmPersonNo As String
    Dim lPayFlag As Integer
    Dim lInnerFeeType As Integer
    Dim dtPayDate As Date
    Dim strPayPersonNo As String
    Dim cPaidAmount As Decimal
    Dim strFeeTypeNo As String
    Dim lTaxRateType As Integer
    ''' <summary>
    ''' This text column is used under its own name, as it stands, in every list that names columns.
    ''' </summary>
    Dim strZhangqi As String
    Dim strCostcenter As String
    Dim strCostBranchNo As String
    Dim strFeeAPACode As String
    Dim strCHKNumber As String
    Dim strAPANumber As String
    Dim lExternalAuthority As Integer
    Dim dtLockFeeDate As Date
    Dim lInnerType As Integer
    Dim lMgrcostFeeFlag As Integer
    Dim strMgrcostFeeTypeNo As String
    Dim strMgrcostFeeRemark As String
    Dim strMgrcostFeeDepartmentNo As String
    Dim strMgrcostFeeSessionNo As String
    Dim strMgrcostFeeUserNo As String
    Dim strMgrcostFeeCostCenterNo As String
    Dim strMgrcostFeeObjectNo As String
    Dim lFinItemProjectType As Integer
    Dim lAccFeeCategoryType As Integer
    Dim lOldInvoID As Integer
    Dim lTranseferType As Integer
    Dim lSXFeeFlag As Integer
    Dim lYSFeeChkFlag As Integer
    Dim lRedFlag As Integer
    Dim dtRedDate As Date
    Dim strRedPersonNo As String
    ''' <summary>
    ''' ProInvoceID is the last column in every list. Anything added after it must also move the
    ''' trailing-comma handling in both SQL builders.
    ''' </summary>
    Dim lProInvoceID As Integer

    ''' <summary>
    ''' A fresh object is cleared, so it starts New with AccountID -1 and the defaults set in
    ''' ClearData.
    ''' </summary>
    Public Sub New()
        ' Nothing in the constructor assigns G_objService. In this class only SetService does, and
        ' LoadFromDB, SaveToDB, Delete, LoadDataFromDB and both SQL builders all call through it,
        ' so SetService must succeed before any of them runs.
        Call SetDefaultNew()
    End Sub

    ''' <summary>
    ''' Stores the service only when it reports a live connection. Otherwise it returns False and
    ''' keeps whatever service was there before.
    ''' </summary>
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean

        ' The connection is tested here once. LoadFromDB, SaveToDB and Delete test DB_IsConnect
        ' again on each call, so a connection lost after this point is caught there rather than
        ' here.
        If objSvc.DB_IsConnect = True Then
            ' Only the object reference is kept. Assigning a different object to the caller's
            ' variable after this call leaves G_objService pointing at the service passed now.
            G_objService = objSvc
            SetService = True
        Else
            ' Callers should check this result. The object's later database calls go through
            ' whatever service was kept from before.
            SetService = False
        End If
    End Function

    ''' <summary>
    ''' Sets the status directly without checks. Setting Ready on an edited object makes SaveToDB
    ''' skip its write. Setting New on a stored object makes it insert a second row.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Get
            ' Reading has no side effects. New means the next SaveToDB inserts, Change that it
            ' updates, Ready that it writes nothing, and any other value that it fails.
            ObjStatus = lObjStatus
        End Get
        Set(ByVal Value As CalvoBex.SysConst.SysObjStatusConstants)
            ' Only the status moves. AccountID and the column fields are untouched, so forcing a
            ' status here does not make the fields match any stored row.
            If lObjStatus <> Value Then
                lObjStatus = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds every failure text appended since the object was created.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' Before the first failure this is Nothing, because neither New nor ClearData assigns
            ' the field. String + treats Nothing as empty, so the first appended text is returned
            ' on its own.
            ErrorMessage = strErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' Changing the key does not mark the object changed. On a Change object it redirects the next
    ''' UPDATE to the new key; on a Ready object nothing is written.
    ''' </summary>
    Public Property AccountID() As Integer
        Get
            ' This is -1 after ClearData, after a successful Delete and after CopyFromDB. It is
            ' positive after a successful LoadFromDB or insert, and after a failed insert it holds
            ' whatever DB_GetInsertID returned.
            AccountID = lAccountID
        End Get
        Set(ByVal Value As Integer)
            ' Setting a key and then calling LoadFromDB with no argument loads that row. Setting
            ' it on a New object does not turn SaveToDB into an update, because the status alone
            ' picks the statement.
            lAccountID = Value
        End Set
    End Property

    ''' <summary>
    ''' Every property below follows this pattern: the setter marks the object only when the value
    ''' really differs. Assigning the same value leaves a Ready object Ready.
    ''' </summary>
    Public Property OrderBillID As Integer
        Get
            Return lOrderBillID
        End Get
        Set(value As Integer)
            ' Integer comparison is exact. Setting -1 on a cleared object changes nothing, while
            ' any other value on a Ready object makes the next SaveToDB send a full UPDATE.
            If lOrderBillID <> value Then
                lOrderBillID = value
                ' ChangeObjStatus looks only at the current status and never at which field
                ' changed, which is why every setter can make the same call.
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID handled like OrderBillID. It is -1 after ClearData and written as the digits -1
    ''' until something sets it.
    ''' </summary>
    Public Property HBillID As Integer
        Get
            Return lHBillID
        End Get
        Set(value As Integer)
            If lHBillID <> value Then
                lHBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. The setter accepts any Integer, so a value with no meaning
    ''' elsewhere is still stored and saved as given.
    ''' </summary>
    Public Property AccountType As Integer
        Get
            Return lAccountType
        End Get
        Set(value As Integer)
            If lAccountType <> value Then
                lAccountType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Currency code, 0 after ClearData. InitCurrType is a separate field, and setting one never
    ''' adjusts the other.
    ''' </summary>
    Public Property CurrencyType As Integer
        Get
            Return lCurrencyType
        End Get
        Set(value As Integer)
            If lCurrencyType <> value Then
                lCurrencyType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column, empty after ClearData. It is read through SB_MyTrim and written between single
    ''' quotes after SB_FormatSQLString in both builders.
    ''' </summary>
    Public Property AccountObjectNo As String
        Get
            Return strAccountObjectNo
        End Get
        Set(value As String)
            ' VB string comparison treats Nothing and "" as equal, so setting Nothing over an
            ' empty string marks nothing.
            If strAccountObjectNo <> value Then
                strAccountObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. It is kept in step with the quoted ObjectName entry in
    ''' both SQL builders.
    ''' </summary>
    Public Property ObjectName As String
        Get
            Return strObjectName
        End Get
        Set(value As String)
            If strObjectName <> value Then
                strObjectName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved rounded to two decimals, as described in GetUpdateSQL.
    ''' </summary>
    Public Property TotalFeeAmount As Decimal
        Get
            ' Returns the value as set, unrounded. The two decimals apply only in the SQL text, so
            ' the field and the stored row can differ until the next reload.
            Return cTotalFeeAmount
        End Get
        Set(value As Decimal)
            ' Decimal comparison is by value, so 1.5 and 1.50 are equal and do not mark the
            ' object.
            If cTotalFeeAmount <> value Then
                cTotalFeeAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved rounded to two decimals, like TotalFeeAmount.
    ''' </summary>
    Public Property OverFeeAmount As Decimal
        Get
            Return cOverFeeAmount
        End Get
        Set(value As Decimal)
            If cOverFeeAmount <> value Then
                cOverFeeAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. It is written as plain digits in both builders.
    ''' </summary>
    Public Property CreditDebitType As Integer
        Get
            Return lCreditDebitType
        End Get
        Set(value As Integer)
            If lCreditDebitType <> value Then
                lCreditDebitType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column, empty after ClearData. Neither SQL builder writes NULL for any column, so the
    ''' stored row always gets this field's text.
    ''' </summary>
    Public Property AccountCode As String
        Get
            Return strAccountCode
        End Get
        Set(value As String)
            If strAccountCode <> value Then
                strAccountCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column, empty after ClearData. Read with SB_MyTrim and written quoted after
    ''' SB_FormatSQLString.
    ''' </summary>
    Public Property InvoiceCode As String
        Get
            Return strInvoiceCode
        End Get
        Set(value As String)
            If strInvoiceCode <> value Then
                strInvoiceCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column with the same read and write path as the other codes. Setting it does not affect
    ''' CheckCode or AccountCode.
    ''' </summary>
    Public Property CallCode As String
        Get
            Return strCallCode
        End Get
        Set(value As String)
            If strCallCode <> value Then
                strCallCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text column, independent of CheckFlag, CheckDate and CheckPersonNo. Each is set and stored
    ''' on its own.
    ''' </summary>
    Public Property CheckCode As String
        Get
            Return strCheckCode
        End Get
        Set(value As String)
            If strCheckCode <> value Then
                strCheckCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer count, 0 after ClearData. The setter has no range check, so a negative count is
    ''' stored as given.
    ''' </summary>
    Public Property PayDayCount As Integer
        Get
            Return lPayDayCount
        End Get
        Set(value As Integer)
            If lPayDayCount <> value Then
                lPayDayCount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. AccountPayType below is a separate field with the same
    ''' handling.
    ''' </summary>
    Public Property AccBillPayType As Integer
        Get
            Return lAccBillPayType
        End Get
        Set(value As Integer)
            If lAccBillPayType <> value Then
                lAccBillPayType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Setting it does not change AccBillPayType.
    ''' </summary>
    Public Property AccountPayType As Integer
        Get
            Return lAccountPayType
        End Get
        Set(value As Integer)
            If lAccountPayType <> value Then
                lAccountPayType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits in both SQL builders.
    ''' </summary>
    Public Property StatusAccountType As Integer
        Get
            Return lStatusAccountType
        End Get
        Set(value As Integer)
            If lStatusAccountType <> value Then
                lStatusAccountType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, empty after ClearData. It passes through SB_FormatSQLString before being quoted,
    ''' as all text columns do.
    ''' </summary>
    Public Property AccountNote As String
        Get
            Return strAccountNote
        End Get
        Set(value As String)
            If strAccountNote <> value Then
                strAccountNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved to whole seconds. A date never set is stored as 1 Jan 1900.
    ''' </summary>
    Public Property MakingDate As Date
        Get
            Return dtMakingDate
        End Get
        Set(value As Date)
            ' Date comparison includes the time, so changing only the time still marks the object.
            If dtMakingDate <> value Then
                dtMakingDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' SaveToDB does not fill this in. A caller that never sets it stores the empty default on
    ''' insert and the current field value on update.
    ''' </summary>
    Public Property MakingPersonNo As String
        Get
            Return strMakingPersonNo
        End Get
        Set(value As String)
            If strMakingPersonNo <> value Then
                strMakingPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like MakingDate, this is left to the caller. An UPDATE writes whatever the field holds,
    ''' including 1900-01-01 00:00:00 if it was never set.
    ''' </summary>
    Public Property LatestDate As Date
        Get
            Return dtLatestDate
        End Get
        Set(value As Date)
            If dtLatestDate <> value Then
                dtLatestDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field that pairs with LatestDate by name only. Neither setter changes the other.
    ''' </summary>
    Public Property LatestPersonNo As String
        Get
            Return strLatestPersonNo
        End Get
        Set(value As String)
            If strLatestPersonNo <> value Then
                strLatestPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. Setting it does not set CheckDate or CheckPersonNo; each of the
    ''' three is stored separately.
    ''' </summary>
    Public Property CheckFlag As Integer
        Get
            Return lCheckFlag
        End Get
        Set(value As Integer)
            If lCheckFlag <> value Then
                lCheckFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' 1900-01-01 after ClearData. Read with DB_MyDate and written to the whole second in 24-hour
    ''' form.
    ''' </summary>
    Public Property CheckDate As Date
        Get
            Return dtCheckDate
        End Get
        Set(value As Date)
            If dtCheckDate <> value Then
                dtCheckDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString in both builders.
    ''' </summary>
    Public Property CheckPersonNo As String
        Get
            Return strCheckPersonNo
        End Get
        Set(value As String)
            If strCheckPersonNo <> value Then
                strCheckPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. ReceiveDate and ReceivePersonNo are not touched when it changes.
    ''' </summary>
    Public Property ReceiveFlag As Integer
        Get
            Return lReceiveFlag
        End Get
        Set(value As Integer)
            If lReceiveFlag <> value Then
                lReceiveFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field with the same 1900-01-01 default and whole-second writing as the other dates.
    ''' </summary>
    Public Property ReceiveDate As Date
        Get
            Return dtReceiveDate
        End Get
        Set(value As Date)
            If dtReceiveDate <> value Then
                dtReceiveDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim on load.
    ''' </summary>
    Public Property ReceivePersonNo As String
        Get
            Return strReceivePersonNo
        End Get
        Set(value As String)
            If strReceivePersonNo <> value Then
                strReceivePersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. The setter is independent of OverDate, OverPersonNo and OverNote.
    ''' </summary>
    Public Property OverFlag As Integer
        Get
            Return lOverFlag
        End Get
        Set(value As Integer)
            If lOverFlag <> value Then
                lOverFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Changing only its time still marks a Ready object.
    ''' </summary>
    Public Property OverDate As Date
        Get
            Return dtOverDate
        End Get
        Set(value As Date)
            If dtOverDate <> value Then
                dtOverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. It follows the same quoted write path as every string
    ''' column.
    ''' </summary>
    Public Property OverPersonNo As String
        Get
            Return strOverPersonNo
        End Get
        Set(value As String)
            If strOverPersonNo <> value Then
                strOverPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. PrintDate and PrintPersonNo are separate and are not set by it.
    ''' </summary>
    Public Property PrintFlag As Integer
        Get
            Return lPrintFlag
        End Get
        Set(value As Integer)
            If lPrintFlag <> value Then
                lPrintFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Written as quoted text, not as a typed parameter.
    ''' </summary>
    Public Property PrintDate As Date
        Get
            Return dtPrintDate
        End Get
        Set(value As Date)
            If dtPrintDate <> value Then
                dtPrintDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property PrintPersonNo As String
        Get
            Return strPrintPersonNo
        End Get
        Set(value As String)
            If strPrintPersonNo <> value Then
                strPrintPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. The setter compares with VB string inequality before
    ''' marking.
    ''' </summary>
    Public Property ClassNo As String
        Get
            Return strClassNo
        End Get
        Set(value As String)
            If strClassNo <> value Then
                strClassNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. It is independent of MgrcostFeeDepartmentNo, which has
    ''' its own column.
    ''' </summary>
    Public Property DepartmentNo As String
        Get
            Return strDepartmentNo
        End Get
        Set(value As String)
            If strDepartmentNo <> value Then
                strDepartmentNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. AccountCode is a separate field, and neither setter
    ''' changes the other.
    ''' </summary>
    Public Property SubAccountCode As String
        Get
            Return strSubAccountCode
        End Get
        Set(value As String)
            If strSubAccountCode <> value Then
                strSubAccountCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim and written quoted.
    ''' </summary>
    Public Property TitleObjectNo As String
        Get
            Return strTitleObjectNo
        End Get
        Set(value As String)
            If strTitleObjectNo <> value Then
                strTitleObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, empty after ClearData. OverNote and AccountNote are separate columns with the
    ''' same handling.
    ''' </summary>
    Public Property CancelNote As String
        Get
            Return strCancelNote
        End Get
        Set(value As String)
            If strCancelNote <> value Then
                strCancelNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property InvoiceType As Integer
        Get
            Return lInvoiceType
        End Get
        Set(value As Integer)
            If lInvoiceType <> value Then
                lInvoiceType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. TransDate is not set along with it.
    ''' </summary>
    Public Property TransFlag As Integer
        Get
            Return lTransFlag
        End Get
        Set(value As Integer)
            If lTransFlag <> value Then
                lTransFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Written to the whole second.
    ''' </summary>
    Public Property TransDate As Date
        Get
            Return dtTransDate
        End Get
        Set(value As Date)
            If dtTransDate <> value Then
                dtTransDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written at full precision, unlike the four rounded amounts.
    ''' </summary>
    Public Property AccExchRate As Decimal
        Get
            Return cAccExchRate
        End Get
        Set(value As Decimal)
            ' Compared at full precision, so changing 6.5 to 6.50 does not mark the object, while
            ' 6.5 to 6.5001 does.
            If cAccExchRate <> value Then
                cAccExchRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Nothing here derives it from PayDayCount; both are
    ''' stored as set.
    ''' </summary>
    Public Property EstimatePayDate As Date
        Get
            Return dtEstimatePayDate
        End Get
        Set(value As Date)
            If dtEstimatePayDate <> value Then
                dtEstimatePayDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. AccOP1Date and AccOP1PersonNo are set separately.
    ''' </summary>
    Public Property AccOP1Flag As Integer
        Get
            Return lAccOP1Flag
        End Get
        Set(value As Integer)
            If lAccOP1Flag <> value Then
                lAccOP1Flag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field with the usual 1900-01-01 default and whole-second writing.
    ''' </summary>
    Public Property AccOP1Date As Date
        Get
            Return dtAccOP1Date
        End Get
        Set(value As Date)
            If dtAccOP1Date <> value Then
                dtAccOP1Date = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property AccOP1PersonNo As String
        Get
            Return strAccOP1PersonNo
        End Get
        Set(value As String)
            If strAccOP1PersonNo <> value Then
                strAccOP1PersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved rounded to two decimals.
    ''' </summary>
    Public Property TotalTaxAmount As Decimal
        Get
            Return cTotalTaxAmount
        End Get
        Set(value As Decimal)
            ' Compared unrounded, like TotalFeeAmount. For example 19.999 is written as 20.00
            ' while the field still returns 19.999.
            If cTotalTaxAmount <> value Then
                cTotalTaxAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written at full precision, so 0.0625 goes out as 0.0625. Nothing in this class derives
    ''' TaxAmount or TotalTaxAmount from it.
    ''' </summary>
    Public Property TaxRate As Decimal
        Get
            Return cTaxRate
        End Get
        Set(value As Decimal)
            If cTaxRate <> value Then
                cTaxRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. It has no link to CurrencyType beyond sitting next to it in
    ''' the column lists.
    ''' </summary>
    Public Property InitCurrType As Integer
        Get
            Return lInitCurrType
        End Get
        Set(value As Integer)
            If lInitCurrType <> value Then
                lInitCurrType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Saved rounded to two decimals.
    ''' </summary>
    Public Property InitTotalAmount As Decimal
        Get
            Return cInitTotalAmount
        End Get
        Set(value As Decimal)
            ' Compared unrounded. 100.004 and 100.001 are both written as 100.00, but the change
            ' still sends an UPDATE.
            If cInitTotalAmount <> value Then
                cInitTotalAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. VATTypeName is a separate column.
    ''' </summary>
    Public Property VATNote As String
        Get
            Return strVATNote
        End Get
        Set(value As String)
            If strVATNote <> value Then
                strVATNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property VATTypeName As String
        Get
            Return strVATTypeName
        End Get
        Set(value As String)
            If strVATTypeName <> value Then
                strVATTypeName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. InnerType and InnerFeeType are separate fields with their
    ''' own columns.
    ''' </summary>
    Public Property AccInnerType As Integer
        Get
            Return lAccInnerType
        End Get
        Set(value As Integer)
            If lAccInnerType <> value Then
                lAccInnerType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property FeeDesc As String
        Get
            Return strFeeDesc
        End Get
        Set(value As String)
            If strFeeDesc <> value Then
                strFeeDesc = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData rather than -1. AccVoucherID, the voucher link field, starts
    ''' at -1 instead.
    ''' </summary>
    Public Property VoucherCode As Integer
        Get
            Return lVoucherCode
        End Get
        Set(value As Integer)
            If lVoucherCode <> value Then
                lVoucherCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at -1 after ClearData.
    ''' </summary>
    Public Property InvoID As Integer
        Get
            Return lInvoID
        End Get
        Set(value As Integer)
            ' Setting -1 on a cleared object is not a change. Setting 0 is, and 0 is then written,
            ' which differs from the -1 default.
            If lInvoID <> value Then
                lInvoID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. FinCloseDate and FinClosePersonNo are not set with it.
    ''' </summary>
    Public Property FinCloseFlag As Integer
        Get
            Return lFinCloseFlag
        End Get
        Set(value As Integer)
            If lFinCloseFlag <> value Then
                lFinCloseFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Written to the whole second.
    ''' </summary>
    Public Property FinCloseDate As Date
        Get
            Return dtFinCloseDate
        End Get
        Set(value As Date)
            If dtFinCloseDate <> value Then
                dtFinCloseDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property FinClosePersonNo As String
        Get
            Return strFinClosePersonNo
        End Get
        Set(value As String)
            If strFinClosePersonNo <> value Then
                strFinClosePersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. FinOverDate and FinOverPersonNo are set separately.
    ''' </summary>
    Public Property FinOverFlag As Integer
        Get
            Return lFinOverFlag
        End Get
        Set(value As Integer)
            If lFinOverFlag <> value Then
                lFinOverFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field with the same default and writing as the other dates.
    ''' </summary>
    Public Property FinOverDate As Date
        Get
            Return dtFinOverDate
        End Get
        Set(value As Date)
            If dtFinOverDate <> value Then
                dtFinOverDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property FinOverPersonNo As String
        Get
            Return strFinOverPersonNo
        End Get
        Set(value As String)
            If strFinOverPersonNo <> value Then
                strFinOverPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData, unlike VoucherCode, which starts at 0.
    ''' </summary>
    Public Property AccVoucherID As Integer
        Get
            Return lAccVoucherID
        End Get
        Set(value As Integer)
            If lAccVoucherID <> value Then
                lAccVoucherID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData. CheckNoteID2 is a second, independent link with the same
    ''' default.
    ''' </summary>
    Public Property CheckNoteID As Integer
        Get
            Return lCheckNoteID
        End Get
        Set(value As Integer)
            If lCheckNoteID <> value Then
                lCheckNoteID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal amount, 0 after ClearData. Written at full precision, not rounded to two decimals.
    ''' </summary>
    Public Property CheckAmount As Decimal
        Get
            Return cCheckAmount
        End Get
        Set(value As Decimal)
            If cCheckAmount <> value Then
                cCheckAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData. Written as -1 until set.
    ''' </summary>
    Public Property TruckBillID As Integer
        Get
            Return lTruckBillID
        End Get
        Set(value As Integer)
            If lTruckBillID <> value Then
                lTruckBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData. Independent of TruckBillID.
    ''' </summary>
    Public Property CarBillID As Integer
        Get
            Return lCarBillID
        End Get
        Set(value As Integer)
            If lCarBillID <> value Then
                lCarBillID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. MgrcostFeeObjectNo and AccountObjectNo are separate
    ''' columns.
    ''' </summary>
    Public Property FeeObjectNo As String
        Get
            Return strFeeObjectNo
        End Get
        Set(value As String)
            If strFeeObjectNo <> value Then
                strFeeObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal quantity, 0 after ClearData. Written unrounded, so 2.5 goes out as 2.5.
    ''' </summary>
    Public Property Unit As Decimal
        Get
            Return cUnit
        End Get
        Set(value As Decimal)
            If cUnit <> value Then
                cUnit = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal price, 0 after ClearData. Nothing in this class multiplies it by Unit or updates any
    ''' amount from it.
    ''' </summary>
    Public Property UnitPrice As Decimal
        Get
            Return cUnitPrice
        End Get
        Set(value As Decimal)
            If cUnitPrice <> value Then
                cUnitPrice = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rate, 0 after ClearData. A rate never set is stored as 0; nothing here substitutes 1.
    ''' </summary>
    Public Property ExchangeRate As Decimal
        Get
            Return cExchangeRate
        End Get
        Set(value As Decimal)
            If cExchangeRate <> value Then
                cExchangeRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rate, 0 after ClearData. Independent of TaxRate and of TaxRateType.
    ''' </summary>
    Public Property CustomTaxRate As Decimal
        Get
            Return cCustomTaxRate
        End Get
        Set(value As Decimal)
            If cCustomTaxRate <> value Then
                cCustomTaxRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. TotalTaxAmount, by contrast, is rounded to
    ''' two decimals.
    ''' </summary>
    Public Property TaxAmount As Decimal
        Get
            Return cTaxAmount
        End Get
        Set(value As Decimal)
            If cTaxAmount <> value Then
                cTaxAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property PrintFeeName As String
        Get
            Return strPrintFeeName
        End Get
        Set(value As String)
            If strPrintFeeName <> value Then
                strPrintFeeName = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. UnitCount is a separate Integer, and Unit a separate
    ''' Decimal.
    ''' </summary>
    Public Property UnitType As Integer
        Get
            Return lUnitType
        End Get
        Set(value As Integer)
            If lUnitType <> value Then
                lUnitType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. InitTotalAmount, unlike this field, is
    ''' rounded to two decimals.
    ''' </summary>
    Public Property InitAmount As Decimal
        Get
            Return cInitAmount
        End Get
        Set(value As Decimal)
            If cInitAmount <> value Then
                cInitAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rate, 0 after ClearData. Written at full precision.
    ''' </summary>
    Public Property InitExchangeRate As Decimal
        Get
            Return cInitExchangeRate
        End Get
        Set(value As Decimal)
            If cInitExchangeRate <> value Then
                cInitExchangeRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property DistributeType As Integer
        Get
            Return lDistributeType
        End Get
        Set(value As Integer)
            If lDistributeType <> value Then
                lDistributeType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property OverNote As String
        Get
            Return strOverNote
        End Get
        Set(value As String)
            If strOverNote <> value Then
                strOverNote = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. It is stored as set and not derived from
    ''' any other amount here.
    ''' </summary>
    Public Property PrintAmount As Decimal
        Get
            Return cPrintAmount
        End Get
        Set(value As Decimal)
            If cPrintAmount <> value Then
                cPrintAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property SectionNo As String
        Get
            Return strSectionNo
        End Get
        Set(value As String)
            If strSectionNo <> value Then
                strSectionNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Second link ID, -1 after ClearData like CheckNoteID. The two are never compared or
    ''' synchronised.
    ''' </summary>
    Public Property CheckNoteID2 As Integer
        Get
            Return lCheckNoteID2
        End Get
        Set(value As Integer)
            If lCheckNoteID2 <> value Then
                lCheckNoteID2 = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. Nothing here adds it to NoTaxFeeAmount or
    ''' TaxAmount.
    ''' </summary>
    Public Property TaxFeeAmount As Decimal
        Get
            Return cTaxFeeAmount
        End Get
        Set(value As Decimal)
            If cTaxFeeAmount <> value Then
                cTaxFeeAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer count, 0 after ClearData. There is no range check, so negative counts are stored.
    ''' </summary>
    Public Property UnitCount As Integer
        Get
            Return lUnitCount
        End Get
        Set(value As Integer)
            If lUnitCount <> value Then
                lUnitCount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer value, 0 after ClearData. Payable is a separate field with no link enforced here.
    ''' </summary>
    Public Property Receivable As Integer
        Get
            Return lReceivable
        End Get
        Set(value As Integer)
            If lReceivable <> value Then
                lReceivable = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer value, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property Payable As Integer
        Get
            Return lPayable
        End Get
        Set(value As Integer)
            If lPayable <> value Then
                lPayable = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. It is not derived from TaxFeeAmount or
    ''' TaxAmount.
    ''' </summary>
    Public Property NoTaxFeeAmount As Decimal
        Get
            Return cNoTaxFeeAmount
        End Get
        Set(value As Decimal)
            If cNoTaxFeeAmount <> value Then
                cNoTaxFeeAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer, 0 after ClearData, despite the money-like name. Values are whole numbers only.
    ''' </summary>
    Public Property TaxMoney As Integer
        Get
            Return lTaxMoney
        End Get
        Set(value As Integer)
            If lTaxMoney <> value Then
                lTaxMoney = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property FeeChkCode As String
        Get
            Return strFeeChkCode
        End Get
        Set(value As String)
            If strFeeChkCode <> value Then
                strFeeChkCode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer, 0 after ClearData. It is separate from the Decimal OverFeeAmount, which is rounded
    ''' on write.
    ''' </summary>
    Public Property OverFee As Integer
        Get
            Return lOverFee
        End Get
        Set(value As Integer)
            If lOverFee <> value Then
                lOverFee = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. Nothing here computes it from the income
    ''' and cost fields.
    ''' </summary>
    Public Property TotalProfit As Decimal
        Get
            Return cTotalProfit
        End Get
        Set(value As Decimal)
            If cTotalProfit <> value Then
                cTotalProfit = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData. ProfitRMB is not recomputed when this changes, so the caller
    ''' keeps the three RMB fields consistent.
    ''' </summary>
    Public Property IncomeRMB As Decimal
        Get
            Return cIncomeRMB
        End Get
        Set(value As Decimal)
            If cIncomeRMB <> value Then
                cIncomeRMB = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. Changing it leaves ProfitRMB as it was.
    ''' </summary>
    Public Property CostRMB As Decimal
        Get
            Return cCostRMB
        End Get
        Set(value As Decimal)
            If cCostRMB <> value Then
                cCostRMB = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored exactly as set. For example, with IncomeRMB 100 and CostRMB 60, this stays 0 until a
    ''' caller sets it.
    ''' </summary>
    Public Property ProfitRMB As Decimal
        Get
            Return cProfitRMB
        End Get
        Set(value As Decimal)
            If cProfitRMB <> value Then
                cProfitRMB = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Rate, 0 after ClearData. The USD amounts are not recalculated from it.
    ''' </summary>
    Public Property USDExchangeRate As Decimal
        Get
            Return cUSDExchangeRate
        End Get
        Set(value As Decimal)
            If cUSDExchangeRate <> value Then
                cUSDExchangeRate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. Independent of IncomeRMB.
    ''' </summary>
    Public Property IncomeUSD As Decimal
        Get
            Return cIncomeUSD
        End Get
        Set(value As Decimal)
            If cIncomeUSD <> value Then
                cIncomeUSD = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData. ProfitUSD is not updated when this changes.
    ''' </summary>
    Public Property CostUSD As Decimal
        Get
            Return cCostUSD
        End Get
        Set(value As Decimal)
            If cCostUSD <> value Then
                cCostUSD = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored as set, like ProfitRMB. Nothing here subtracts CostUSD from IncomeUSD.
    ''' </summary>
    Public Property ProfitUSD As Decimal
        Get
            Return cProfitUSD
        End Get
        Set(value As Decimal)
            If cProfitUSD <> value Then
                cProfitUSD = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData. Written as -1 until set.
    ''' </summary>
    Public Property ProfitID As Integer
        Get
            Return lProfitID
        End Get
        Set(value As Integer)
            If lProfitID <> value Then
                lProfitID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. ConfirmDate and ConfirmPersonNo are set separately.
    ''' </summary>
    Public Property ConfirmFlag As Integer
        Get
            Return lConfirmFlag
        End Get
        Set(value As Integer)
            If lConfirmFlag <> value Then
                lConfirmFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Written to the whole second.
    ''' </summary>
    Public Property ConfirmDate As Date
        Get
            Return dtConfirmDate
        End Get
        Set(value As Date)
            If dtConfirmDate <> value Then
                dtConfirmDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property ConfirmPersonNo As String
        Get
            Return strConfirmPersonNo
        End Get
        Set(value As String)
            If strConfirmPersonNo <> value Then
                strConfirmPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. PayDate, PayPersonNo and PaidAmount are not changed by it.
    ''' </summary>
    Public Property PayFlag As Integer
        Get
            Return lPayFlag
        End Get
        Set(value As Integer)
            If lPayFlag <> value Then
                lPayFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Separate from InnerType and AccInnerType.
    ''' </summary>
    Public Property InnerFeeType As Integer
        Get
            Return lInnerFeeType
        End Get
        Set(value As Integer)
            If lInnerFeeType <> value Then
                lInnerFeeType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. EstimatePayDate is a separate column.
    ''' </summary>
    Public Property PayDate As Date
        Get
            Return dtPayDate
        End Get
        Set(value As Date)
            If dtPayDate <> value Then
                dtPayDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property PayPersonNo As String
        Get
            Return strPayPersonNo
        End Get
        Set(value As String)
            If strPayPersonNo <> value Then
                strPayPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Amount, 0 after ClearData and written unrounded. It is not compared with TotalFeeAmount
    ''' here.
    ''' </summary>
    Public Property PaidAmount As Decimal
        Get
            Return cPaidAmount
        End Get
        Set(value As Decimal)
            If cPaidAmount <> value Then
                cPaidAmount = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. MgrcostFeeTypeNo is a separate column.
    ''' </summary>
    Public Property FeeTypeNo As String
        Get
            Return strFeeTypeNo
        End Get
        Set(value As String)
            If strFeeTypeNo <> value Then
                strFeeTypeNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike the other type codes, this starts at 1000 after ClearData.
    ''' </summary>
    Public Property TaxRateType As Integer
        Get
            Return lTaxRateType
        End Get
        Set(value As Integer)
            ' Comparing against the 1000 default means assigning 1000 to a cleared object is no
            ' change, while assigning 0 is one.
            If lTaxRateType <> value Then
                lTaxRateType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property Zhangqi As String
        Get
            Return strZhangqi
        End Get
        Set(value As String)
            If strZhangqi <> value Then
                strZhangqi = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. MgrcostFeeCostCenterNo is a separate column.
    ''' </summary>
    Public Property Costcenter As String
        Get
            Return strCostcenter
        End Get
        Set(value As String)
            If strCostcenter <> value Then
                strCostcenter = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property CostBranchNo As String
        Get
            Return strCostBranchNo
        End Get
        Set(value As String)
            If strCostBranchNo <> value Then
                strCostBranchNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. APANumber is a separate column.
    ''' </summary>
    Public Property FeeAPACode As String
        Get
            Return strFeeAPACode
        End Get
        Set(value As String)
            If strFeeAPACode <> value Then
                strFeeAPACode = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property CHKNumber As String
        Get
            Return strCHKNumber
        End Get
        Set(value As String)
            If strCHKNumber <> value Then
                strCHKNumber = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Written quoted in both builders.
    ''' </summary>
    Public Property APANumber As String
        Get
            Return strAPANumber
        End Get
        Set(value As String)
            If strAPANumber <> value Then
                strAPANumber = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer, 0 after ClearData. Stored as given, with no check on its value here.
    ''' </summary>
    Public Property ExternalAuthority As Integer
        Get
            Return lExternalAuthority
        End Get
        Set(value As Integer)
            If lExternalAuthority <> value Then
                lExternalAuthority = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Nothing in this class reads it to block edits or
    ''' saves.
    ''' </summary>
    Public Property LockFeeDate As Date
        Get
            Return dtLockFeeDate
        End Get
        Set(value As Date)
            If dtLockFeeDate <> value Then
                dtLockFeeDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property InnerType As Integer
        Get
            Return lInnerType
        End Get
        Set(value As Integer)
            If lInnerType <> value Then
                lInnerType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. The Mgrcost text fields below are set independently of it.
    ''' </summary>
    Public Property MgrcostFeeFlag As Integer
        Get
            Return lMgrcostFeeFlag
        End Get
        Set(value As Integer)
            If lMgrcostFeeFlag <> value Then
                lMgrcostFeeFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. It is one of seven Mgrcost text columns handled
    ''' identically.
    ''' </summary>
    Public Property MgrcostFeeTypeNo As String
        Get
            Return strMgrcostFeeTypeNo
        End Get
        Set(value As String)
            If strMgrcostFeeTypeNo <> value Then
                strMgrcostFeeTypeNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Free text, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property MgrcostFeeRemark As String
        Get
            Return strMgrcostFeeRemark
        End Get
        Set(value As String)
            If strMgrcostFeeRemark <> value Then
                strMgrcostFeeRemark = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Independent of DepartmentNo.
    ''' </summary>
    Public Property MgrcostFeeDepartmentNo As String
        Get
            Return strMgrcostFeeDepartmentNo
        End Get
        Set(value As String)
            If strMgrcostFeeDepartmentNo <> value Then
                strMgrcostFeeDepartmentNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Read through SB_MyTrim.
    ''' </summary>
    Public Property MgrcostFeeSessionNo As String
        Get
            Return strMgrcostFeeSessionNo
        End Get
        Set(value As String)
            If strMgrcostFeeSessionNo <> value Then
                strMgrcostFeeSessionNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property MgrcostFeeUserNo As String
        Get
            Return strMgrcostFeeUserNo
        End Get
        Set(value As String)
            If strMgrcostFeeUserNo <> value Then
                strMgrcostFeeUserNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Independent of Costcenter.
    ''' </summary>
    Public Property MgrcostFeeCostCenterNo As String
        Get
            Return strMgrcostFeeCostCenterNo
        End Get
        Set(value As String)
            If strMgrcostFeeCostCenterNo <> value Then
                strMgrcostFeeCostCenterNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData, and the last of the Mgrcost columns.
    ''' </summary>
    Public Property MgrcostFeeObjectNo As String
        Get
            Return strMgrcostFeeObjectNo
        End Get
        Set(value As String)
            If strMgrcostFeeObjectNo <> value Then
                strMgrcostFeeObjectNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property FinItemProjectType As Integer
        Get
            Return lFinItemProjectType
        End Get
        Set(value As Integer)
            If lFinItemProjectType <> value Then
                lFinItemProjectType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property AccFeeCategoryType As Integer
        Get
            Return lAccFeeCategoryType
        End Get
        Set(value As Integer)
            If lAccFeeCategoryType <> value Then
                lAccFeeCategoryType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Link ID, -1 after ClearData like InvoID. Setting InvoID does not copy the old value here.
    ''' </summary>
    Public Property OldInvoID As Integer
        Get
            Return lOldInvoID
        End Get
        Set(value As Integer)
            If lOldInvoID <> value Then
                lOldInvoID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer code, 0 after ClearData. The name is used as it stands in every column list.
    ''' </summary>
    Public Property TranseferType As Integer
        Get
            Return lTranseferType
        End Get
        Set(value As Integer)
            If lTranseferType <> value Then
                lTranseferType = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property SXFeeFlag As Integer
        Get
            Return lSXFeeFlag
        End Get
        Set(value As Integer)
            If lSXFeeFlag <> value Then
                lSXFeeFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. Written as plain digits.
    ''' </summary>
    Public Property YSFeeChkFlag As Integer
        Get
            Return lYSFeeChkFlag
        End Get
        Set(value As Integer)
            If lYSFeeChkFlag <> value Then
                lYSFeeChkFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Flag, 0 after ClearData. RedDate and RedPersonNo are set separately.
    ''' </summary>
    Public Property RedFlag As Integer
        Get
            Return lRedFlag
        End Get
        Set(value As Integer)
            If lRedFlag <> value Then
                lRedFlag = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date field, 1900-01-01 after ClearData. Written to the whole second.
    ''' </summary>
    Public Property RedDate As Date
        Get
            Return dtRedDate
        End Get
        Set(value As Date)
            If dtRedDate <> value Then
                dtRedDate = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Text field, empty after ClearData. Quoted after SB_FormatSQLString.
    ''' </summary>
    Public Property RedPersonNo As String
        Get
            Return strRedPersonNo
        End Get
        Set(value As String)
            If strRedPersonNo <> value Then
                strRedPersonNo = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts at 0 after ClearData, not -1 like the other link IDs.
    ''' </summary>
    Public Property ProInvoceID As Integer
        Get
            Return lProInvoceID
        End Get
        Set(value As Integer)
            ' Because the default is 0, assigning -1 to a cleared object counts as a change and -1
            ' is then saved.
            If lProInvoceID <> value Then
                lProInvoceID = value
                Call ChangeObjStatus()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Loads one row by key into the fields and marks the object Ready. With no argument it reloads
    ''' the current AccountID. Any failure clears the object, so a failed reload also discards the
    ''' data it held before.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean
        ' Runtime errors from the service calls or the recordset land at L1 instead of reaching
        ' the caller.
        On Error GoTo L1

        ' A negative key after this means neither the argument nor AccountID names a row. The
        ' object is cleared and False is returned with no message.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Call ClearData()
            Exit Function
        End If

        ' Set explicitly so that every path except the success branch ends with False, including
        ' the jumps to L1.
        LoadFromDB = False
        ' No reconnect is attempted. A lost connection simply fails the load and clears the
        ' object.
        If G_objService.DB_IsConnect = True Then

            ' On success the object now represents lKey, which may differ from the AccountID it
            ' held before.
            If LoadDataFromDB(lKey) = True Then
                ' AccountID is assigned only after LoadDataFromDB reports success, since
                ' LoadDataFromDB never sets it. After a failure the key stays at -1 from
                ' ClearData.
                lAccountID = lKey
                LoadFromDB = True
            Else
                ' A missing row also ends up at L1, so the previous contents are discarded just as
                ' for a read error.
                GoTo L1
            End If
        Else
            ' This assignment replaces any earlier text rather than appending. L1 then appends
            ' Err.Description to it.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If
        ' Ready is set only here, after every field has been read, so a half-read row never counts
        ' as unchanged.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready
        ' Keeps the success path out of L1, which would otherwise clear the fields just loaded.
        Exit Function
L1:
        ' A read error can leave some fields from the new row and others from the old one.
        ' Clearing stops that mix from being saved as a change.
        Call ClearData()
        ' ErrorMessage is appended to and never reset in this class, so after several failures it
        ' holds all their texts joined together. A missing row adds no text here, because no
        ' runtime error was raised.
        strErrorMsg = strErrorMsg + Err.Description
        Exit Function

    End Function

    ''' <summary>
    ''' Loads a row as a template for a new one. The fields are kept, AccountID becomes -1 and the
    ''' status becomes New, so SaveToDB inserts a copy. Returns False for a negative key or a failed
    ''' load; a failed load leaves the object cleared.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' With no argument the object copies its own row. If the result is still negative, the
        ' function returns False and nothing changes.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Exit Function
        End If

        ' When the object already holds this row unchanged, no reload is needed. As on the reload
        ' path, AccountID drops to -1 and the status flips to New, so the next SaveToDB inserts the
        ' same field values as a new row.
        If lKey = lAccountID _
          And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready Then
            ' For example, an unedited object holding key 42, called with 42 or with no argument,
            ' lands here. AccountID becomes -1 and the 42 row's values stay in the fields.
            lAccountID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New
            CopyFromDB = True
            Exit Function
        End If

        ' Here the object holds another row or has unsaved edits, so the source row is read fresh.
        ' Any edits are lost, and a failed load leaves the object cleared.
        If Me.LoadFromDB(lKey) = True Then
            ' -1 marks the copy as having no row yet. SaveToDB sets the real key from the insert.
            lAccountID = -1
            ' LoadFromDB has just set Ready. Overriding it with New is what routes the next
            ' SaveToDB to GetInsertSQL instead of doing nothing.
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New
            CopyFromDB = True
        Else
            ' LoadFromDB has already cleared the object and appended any error text. This function
            ' adds none of its own.
            CopyFromDB = False
        End If

    End Function


    ''' <summary>
    ''' Writes the object according to ObjStatus and returns True when the stored row matches it
    ''' afterwards. On False, the reason is appended to ErrorMessage. Fields are sent as they stand;
    ''' MakingDate, LatestDate and the person numbers are not filled in here.
    ''' </summary>
    Public Function SaveToDB() As Boolean
        ' Any runtime error in building the SQL or in the service calls jumps to L1, so the caller
        ' gets False instead of an exception.
        On Error GoTo L1
        Dim strSQL As String

        ' Without a live connection nothing is attempted and the status is unchanged.
        If G_objService.DB_IsConnect = True Then

            ' The status alone picks the statement. Fields assigned directly inside this class, as
            ' in LoadDataFromDB and ClearData, never mark the object as changed.
            Select Case lObjStatus

                Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New

                    ' The INSERT text is built from the fields at this moment. Edits made after
                    ' this call are not in it.
                    strSQL = Me.GetInsertSQL()
                    ' AccountID is not in the column list. The database assigns it and
                    ' DB_GetInsertID returns it. The returned value is stored even when it is 0 or
                    ' negative, so after a failed insert AccountID no longer holds -1.
                    lAccountID = G_objService.DB_GetInsertID(strSQL, False)

                    ' Only a positive key counts as a successful insert. On failure the status
                    ' stays New, so calling SaveToDB again tries another insert.
                    If lAccountID > 0 Then
                        ' Ready here does not mean the row matches the fields exactly. The rounded
                        ' amounts and whole-second dates in the row can differ from the unrounded
                        ' field values until a reload.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready
                        SaveToDB = True
                    Else
                        ' Replaces earlier error text, then L1 appends Err.Description.
                        strErrorMsg = "新增数据错误!"
                        GoTo L1
                    End If


                ' Updates the row named by AccountID with every field.
                Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Change

                    ' GetUpdateSQL reads AccountID now, so the row written is the one the key
                    ' names at this moment.
                    strSQL = Me.GetUpdateSQL()
                    ' On failure the status stays Change, so a retry sends the same full UPDATE
                    ' again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        ' After this, further property edits flip the status back to Change
                        ' through ChangeObjStatus.
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready
                        SaveToDB = True
                    Else
                        ' Replaces earlier error text, then L1 appends Err.Description.
                        strErrorMsg = "更新数据错误!"
                        GoTo L1
                    End If
                ' Nothing is written for an unchanged object, and the call still succeeds.
                Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready
                    SaveToDB = True
                ' Any other status, such as Deleted, makes the save fail without touching the
                ' database.
                Case Else
                    ' Replaces earlier error text. The status itself is left unchanged, so later
                    ' calls fail the same way until something resets it.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo L1
            End Select
        Else
            ' The status is left as it was, so a later call with a live connection tries the same
            ' kind of statement again.
            strErrorMsg = "没有数据库联结!"
            GoTo L1
        End If

        Exit Function
' Reached on any failure; the return value stays False. Err.Description is empty when the jump
' came from a GoTo rather than a runtime error, so only the message set before it remains.
L1:
        strErrorMsg = strErrorMsg + Err.Description
        Exit Function
    End Function

    ''' <summary>
    ''' Deletes the row for the given key, or for AccountID when none is given, and clears the
    ''' object on success. A failure returns False and leaves the fields as they stood at that
    ''' point.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean
        ' Errors in the service calls jump to L1, which leaves the status as it was and the fields
        ' as LoadDataFromDB left them.
        On Error GoTo L1

        ' With no argument the current AccountID is used. A negative result, such as -1 after
        ' ClearData, means there is no row to delete.
        If lKey < 0 Then lKey = lAccountID
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If

        ' Reading the row first means a key with no row fails here with False and no DELETE is
        ' sent. The read writes the row's values into the fields without touching the status or
        ' AccountID.
        If LoadDataFromDB(lKey) = False Then
            ' This assignment replaces any text LoadDataFromDB appended. The other failure paths
            ' add to ErrorMessage instead.
            strErrorMsg = "LoadDataFromDB错误!"
            Delete = False
            Exit Function
        End If


        ' At this point the fields hold the target row, read by LoadDataFromDB. On success they
        ' are thrown away by ClearData below.
        If G_objService.DB_IsConnect = True Then
            Dim strSql As String
            ' Deletes by the key resolved above, which differs from AccountID when one was passed.
            ' The object's status is not consulted, so a New or Change object can still remove a
            ' stored row.
            strSql = "Delete From SvcAccount Where AccountID= " & lKey
            ' Only the Boolean result decides success. The number of rows removed is not checked
            ' here.
            If G_objService.DB_ExecUpdateSQL(strSql, False) Then
                ' ClearData below also sets New, so the object ends New with AccountID -1 either
                ' way after a successful delete.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New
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

' A successful delete falls through to here, so the object comes back cleared: status New,
' AccountID -1 and every field at its default. Error paths jump to L1 instead and keep whatever
' LoadDataFromDB put in the fields.
ExitLine:

        Call ClearData()
        Exit Function
L1:
        strErrorMsg = strErrorMsg + Err.Description
        Exit Function
    End Function

    ''' <summary>
    ''' Reads one row into the fields by column name. Column order in the table does not matter, but
    ''' each named column must exist; a missing one raises an error that ends at L0. Returns False
    ''' when no row has the key. Status and AccountID are left for the caller to set.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean
        On Error GoTo L0

        ' Stays Nothing if DB_ExecSelectSQL raises before returning, and the Nothing check at
        ' ExitLine then skips the Close.
        Dim rsData As ADODB.Recordset
        ' The key is an Integer, so the joined text holds only digits and an optional minus sign.
        rsData = G_objService.DB_ExecSelectSQL("Select * From SvcAccount Where AccountID= " & lKey, False)

        ' An empty result returns False without setting ErrorMessage.
        If rsData.EOF = True Then
            ' Uses GoTo ExitLine rather than Exit Function, so the recordset is closed on this
            ' path too.
            LoadDataFromDB = False
            GoTo ExitLine
        Else
            ' True is set before the fields are read. An error part-way through resets it to False
            ' at L0.
            LoadDataFromDB = True
        End If
        ' Each line reads its own column by name. If one raises, fields above it hold the new
        ' row's values and fields below still hold what was there before.
        lOrderBillID = G_objService.SB_MyVal(rsData.Fields("OrderBillID").Value)
        lHBillID = G_objService.SB_MyVal(rsData.Fields("HBillID").Value)
        lAccountType = G_objService.SB_MyVal(rsData.Fields("AccountType").Value)
        lCurrencyType = G_objService.SB_MyVal(rsData.Fields("CurrencyType").Value)
        strAccountObjectNo = G_objService.SB_MyTrim(rsData.Fields("AccountObjectNo").Value)
        strObjectName = G_objService.SB_MyTrim(rsData.Fields("ObjectName").Value)
        ' Read at whatever precision the column returns. The two-decimal rounding applies only
        ' when writing.
        cTotalFeeAmount = G_objService.SB_MyVal(rsData.Fields("TotalFeeAmount").Value)
        cOverFeeAmount = G_objService.SB_MyVal(rsData.Fields("OverFeeAmount").Value)
        lCreditDebitType = G_objService.SB_MyVal(rsData.Fields("CreditDebitType").Value)
        strAccountCode = G_objService.SB_MyTrim(rsData.Fields("AccountCode").Value)
        strInvoiceCode = G_objService.SB_MyTrim(rsData.Fields("InvoiceCode").Value)
        strCallCode = G_objService.SB_MyTrim(rsData.Fields("CallCode").Value)
        strCheckCode = G_objService.SB_MyTrim(rsData.Fields("CheckCode").Value)
        lPayDayCount = G_objService.SB_MyVal(rsData.Fields("PayDayCount").Value)
        lAccBillPayType = G_objService.SB_MyVal(rsData.Fields("AccBillPayType").Value)
        lAccountPayType = G_objService.SB_MyVal(rsData.Fields("AccountPayType").Value)
        lStatusAccountType = G_objService.SB_MyVal(rsData.Fields("StatusAccountType").Value)
        strAccountNote = G_objService.SB_MyTrim(rsData.Fields("AccountNote").Value)
        ' Dates go through DB_MyDate, text through SB_MyTrim and numbers through SB_MyVal. A new
        ' column should use the helper that matches its field type.
        dtMakingDate = G_objService.DB_MyDate(rsData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rsData.Fields("MakingPersonNo").Value)
        dtLatestDate = G_objService.DB_MyDate(rsData.Fields("LatestDate").Value)
        strLatestPersonNo = G_objService.SB_MyTrim(rsData.Fields("LatestPersonNo").Value)
        lCheckFlag = G_objService.SB_MyVal(rsData.Fields("CheckFlag").Value)
        dtCheckDate = G_objService.DB_MyDate(rsData.Fields("CheckDate").Value)
        strCheckPersonNo = G_objService.SB_MyTrim(rsData.Fields("CheckPersonNo").Value)
        lReceiveFlag = G_objService.SB_MyVal(rsData.Fields("ReceiveFlag").Value)
        dtReceiveDate = G_objService.DB_MyDate(rsData.Fields("ReceiveDate").Value)
        strReceivePersonNo = G_objService.SB_MyTrim(rsData.Fields("ReceivePersonNo").Value)
        lOverFlag = G_objService.SB_MyVal(rsData.Fields("OverFlag").Value)
        dtOverDate = G_objService.DB_MyDate(rsData.Fields("OverDate").Value)
        strOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("OverPersonNo").Value)
        lPrintFlag = G_objService.SB_MyVal(rsData.Fields("PrintFlag").Value)
        dtPrintDate = G_objService.DB_MyDate(rsData.Fields("PrintDate").Value)
        strPrintPersonNo = G_objService.SB_MyTrim(rsData.Fields("PrintPersonNo").Value)
        strClassNo = G_objService.SB_MyTrim(rsData.Fields("ClassNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("DepartmentNo").Value)
        strSubAccountCode = G_objService.SB_MyTrim(rsData.Fields("SubAccountCode").Value)
        strTitleObjectNo = G_objService.SB_MyTrim(rsData.Fields("TitleObjectNo").Value)
        strCancelNote = G_objService.SB_MyTrim(rsData.Fields("CancelNote").Value)
        lInvoiceType = G_objService.SB_MyVal(rsData.Fields("InvoiceType").Value)
        lTransFlag = G_objService.SB_MyVal(rsData.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rsData.Fields("TransDate").Value)
        cAccExchRate = G_objService.SB_MyVal(rsData.Fields("AccExchRate").Value)
        dtEstimatePayDate = G_objService.DB_MyDate(rsData.Fields("EstimatePayDate").Value)
        lAccOP1Flag = G_objService.SB_MyVal(rsData.Fields("AccOP1Flag").Value)
        dtAccOP1Date = G_objService.DB_MyDate(rsData.Fields("AccOP1Date").Value)
        strAccOP1PersonNo = G_objService.SB_MyTrim(rsData.Fields("AccOP1PersonNo").Value)
        cTotalTaxAmount = G_objService.SB_MyVal(rsData.Fields("TotalTaxAmount").Value)
        cTaxRate = G_objService.SB_MyVal(rsData.Fields("TaxRate").Value)
        lInitCurrType = G_objService.SB_MyVal(rsData.Fields("InitCurrType").Value)
        cInitTotalAmount = G_objService.SB_MyVal(rsData.Fields("InitTotalAmount").Value)
        strVATNote = G_objService.SB_MyTrim(rsData.Fields("VATNote").Value)
        strVATTypeName = G_objService.SB_MyTrim(rsData.Fields("VATTypeName").Value)
        lAccInnerType = G_objService.SB_MyVal(rsData.Fields("AccInnerType").Value)
        strFeeDesc = G_objService.SB_MyTrim(rsData.Fields("FeeDesc").Value)
        lVoucherCode = G_objService.SB_MyVal(rsData.Fields("VoucherCode").Value)
        ' A stored -1 comes back as -1, matching the ClearData default for this link.
        lInvoID = G_objService.SB_MyVal(rsData.Fields("InvoID").Value)
        lFinCloseFlag = G_objService.SB_MyVal(rsData.Fields("FinCloseFlag").Value)
        dtFinCloseDate = G_objService.DB_MyDate(rsData.Fields("FinCloseDate").Value)
        strFinClosePersonNo = G_objService.SB_MyTrim(rsData.Fields("FinClosePersonNo").Value)
        lFinOverFlag = G_objService.SB_MyVal(rsData.Fields("FinOverFlag").Value)
        dtFinOverDate = G_objService.DB_MyDate(rsData.Fields("FinOverDate").Value)
        strFinOverPersonNo = G_objService.SB_MyTrim(rsData.Fields("FinOverPersonNo").Value)
        lAccVoucherID = G_objService.SB_MyVal(rsData.Fields("AccVoucherID").Value)
        lCheckNoteID = G_objService.SB_MyVal(rsData.Fields("CheckNoteID").Value)
        cCheckAmount = G_objService.SB_MyVal(rsData.Fields("CheckAmount").Value)
        lTruckBillID = G_objService.SB_MyVal(rsData.Fields("TruckBillID").Value)
        lCarBillID = G_objService.SB_MyVal(rsData.Fields("CarBillID").Value)
        strFeeObjectNo = G_objService.SB_MyTrim(rsData.Fields("FeeObjectNo").Value)
        cUnit = G_objService.SB_MyVal(rsData.Fields("Unit").Value)
        cUnitPrice = G_objService.SB_MyVal(rsData.Fields("UnitPrice").Value)
        cExchangeRate = G_objService.SB_MyVal(rsData.Fields("ExchangeRate").Value)
        cCustomTaxRate = G_objService.SB_MyVal(rsData.Fields("CustomTaxRate").Value)
        cTaxAmount = G_objService.SB_MyVal(rsData.Fields("TaxAmount").Value)
        strPrintFeeName = G_objService.SB_MyTrim(rsData.Fields("PrintFeeName").Value)
        lUnitType = G_objService.SB_MyVal(rsData.Fields("UnitType").Value)
        cInitAmount = G_objService.SB_MyVal(rsData.Fields("InitAmount").Value)
        cInitExchangeRate = G_objService.SB_MyVal(rsData.Fields("InitExchangeRate").Value)
        lDistributeType = G_objService.SB_MyVal(rsData.Fields("DistributeType").Value)
        strOverNote = G_objService.SB_MyTrim(rsData.Fields("OverNote").Value)
        cPrintAmount = G_objService.SB_MyVal(rsData.Fields("PrintAmount").Value)
        strSectionNo = G_objService.SB_MyTrim(rsData.Fields("SectionNo").Value)
        lCheckNoteID2 = G_objService.SB_MyVal(rsData.Fields("CheckNoteID2").Value)
        cTaxFeeAmount = G_objService.SB_MyVal(rsData.Fields("TaxFeeAmount").Value)
        lUnitCount = G_objService.SB_MyVal(rsData.Fields("UnitCount").Value)
        lReceivable = G_objService.SB_MyVal(rsData.Fields("Receivable").Value)
        lPayable = G_objService.SB_MyVal(rsData.Fields("Payable").Value)
        cNoTaxFeeAmount = G_objService.SB_MyVal(rsData.Fields("NoTaxFeeAmount").Value)
        lTaxMoney = G_objService.SB_MyVal(rsData.Fields("TaxMoney").Value)
        strFeeChkCode = G_objService.SB_MyTrim(rsData.Fields("FeeChkCode").Value)
        lOverFee = G_objService.SB_MyVal(rsData.Fields("OverFee").Value)
        cTotalProfit = G_objService.SB_MyVal(rsData.Fields("TotalProfit").Value)
        cIncomeRMB = G_objService.SB_MyVal(rsData.Fields("IncomeRMB").Value)
        cCostRMB = G_objService.SB_MyVal(rsData.Fields("CostRMB").Value)
        cProfitRMB = G_objService.SB_MyVal(rsData.Fields("ProfitRMB").Value)
        cUSDExchangeRate = G_objService.SB_MyVal(rsData.Fields("USDExchangeRate").Value)
        cIncomeUSD = G_objService.SB_MyVal(rsData.Fields("IncomeUSD").Value)
        cCostUSD = G_objService.SB_MyVal(rsData.Fields("CostUSD").Value)
        cProfitUSD = G_objService.SB_MyVal(rsData.Fields("ProfitUSD").Value)
        lProfitID = G_objService.SB_MyVal(rsData.Fields("ProfitID").Value)
        lConfirmFlag = G_objService.SB_MyVal(rsData.Fields("ConfirmFlag").Value)
        dtConfirmDate = G_objService.DB_MyDate(rsData.Fields("ConfirmDate").Value)
        strConfirmPersonNo = G_objService.SB_MyTrim(rsData.Fields("ConfirmPersonNo").Value)
        lPayFlag = G_objService.SB_MyVal(rsData.Fields("PayFlag").Value)
        lInnerFeeType = G_objService.SB_MyVal(rsData.Fields("InnerFeeType").Value)
        dtPayDate = G_objService.DB_MyDate(rsData.Fields("PayDate").Value)
        strPayPersonNo = G_objService.SB_MyTrim(rsData.Fields("PayPersonNo").Value)
        cPaidAmount = G_objService.SB_MyVal(rsData.Fields("PaidAmount").Value)
        strFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("FeeTypeNo").Value)
        ' A row saved with the ClearData default reloads TaxRateType as 1000.
        lTaxRateType = G_objService.SB_MyVal(rsData.Fields("TaxRateType").Value)
        strZhangqi = G_objService.SB_MyTrim(rsData.Fields("Zhangqi").Value)
        strCostcenter = G_objService.SB_MyTrim(rsData.Fields("Costcenter").Value)
        strCostBranchNo = G_objService.SB_MyTrim(rsData.Fields("CostBranchNo").Value)
        strFeeAPACode = G_objService.SB_MyTrim(rsData.Fields("FeeAPACode").Value)
        strCHKNumber = G_objService.SB_MyTrim(rsData.Fields("CHKNumber").Value)
        strAPANumber = G_objService.SB_MyTrim(rsData.Fields("APANumber").Value)
        lExternalAuthority = G_objService.SB_MyVal(rsData.Fields("ExternalAuthority").Value)
        dtLockFeeDate = G_objService.DB_MyDate(rsData.Fields("LockFeeDate").Value)
        lInnerType = G_objService.SB_MyVal(rsData.Fields("InnerType").Value)
        lMgrcostFeeFlag = G_objService.SB_MyVal(rsData.Fields("MgrcostFeeFlag").Value)
        strMgrcostFeeTypeNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeTypeNo").Value)
        strMgrcostFeeRemark = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeRemark").Value)
        strMgrcostFeeDepartmentNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeDepartmentNo").Value)
        strMgrcostFeeSessionNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeSessionNo").Value)
        strMgrcostFeeUserNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeUserNo").Value)
        strMgrcostFeeCostCenterNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeCostCenterNo").Value)
        strMgrcostFeeObjectNo = G_objService.SB_MyTrim(rsData.Fields("MgrcostFeeObjectNo").Value)
        lFinItemProjectType = G_objService.SB_MyVal(rsData.Fields("FinItemProjectType").Value)
        lAccFeeCategoryType = G_objService.SB_MyVal(rsData.Fields("AccFeeCategoryType").Value)
        lOldInvoID = G_objService.SB_MyVal(rsData.Fields("OldInvoID").Value)
        lTranseferType = G_objService.SB_MyVal(rsData.Fields("TranseferType").Value)
        lSXFeeFlag = G_objService.SB_MyVal(rsData.Fields("SXFeeFlag").Value)
        lYSFeeChkFlag = G_objService.SB_MyVal(rsData.Fields("YSFeeChkFlag").Value)
        lRedFlag = G_objService.SB_MyVal(rsData.Fields("RedFlag").Value)
        dtRedDate = G_objService.DB_MyDate(rsData.Fields("RedDate").Value)
        strRedPersonNo = G_objService.SB_MyTrim(rsData.Fields("RedPersonNo").Value)
        ' Last column read. A new column read after it must also be added to ClearData and to both
        ' SQL builders.
        lProInvoceID = G_objService.SB_MyVal(rsData.Fields("ProInvoceID").Value)
        ' Skips the L0 handler on a normal finish.
        GoTo ExitLine
' Fields read before the error keep their new values. The caller decides whether to clear them.
L0:
        strErrorMsg = strErrorMsg + Err.Description
        LoadDataFromDB = False
ExitLine:
        ' ExitLine is reached by the success path, the empty-result path and the error path, so
        ' the recordset is closed in every case that opened it.
        If Not rsData Is Nothing Then
            ' State is a bit mask. The And keeps only the open bit, so an open recordset is closed
            ' even when other state bits are also set.
            If (rsData.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rsData.Close()
        End If
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes every column, not only the edited ones. The stored row ends up
    ''' matching this object in full, and any change made to it elsewhere since the load is
    ''' overwritten. Every column listed in GetInsertSQL must also appear here, or edits to that
    ''' column are never saved.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        Dim strSQL As String
        ' Values are joined straight into the text with no parameters. The statement depends only
        ' on the field values at the moment of the call.
        strSQL = "Update SvcAccount Set "
        ' Integers need no quotes. A cleared link ID gives the text OrderBillID =-1.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "HBillID =" & lHBillID & ","
        strSQL = strSQL & "AccountType =" & lAccountType & ","
        strSQL = strSQL & "CurrencyType =" & lCurrencyType & ","
        ' Text values are wrapped in single quotes after SB_FormatSQLString. Every string column
        ' goes through it in both builders.
        strSQL = strSQL + "AccountObjectNo ='" + G_objService.SB_FormatSQLString(strAccountObjectNo) + "',"
        strSQL = strSQL + "ObjectName ='" + G_objService.SB_FormatSQLString(strObjectName) + "',"
        ' Format with "0.00" rounds to two decimals, with no thousands separator. For example,
        ' 1234.5678 is written as 1234.57 and 5 as 5.00. Only TotalFeeAmount, OverFeeAmount,
        ' TotalTaxAmount and InitTotalAmount are rounded this way. The other Decimal fields are
        ' written at full precision.
        strSQL = strSQL + "TotalFeeAmount =" + Format(cTotalFeeAmount, "0.00") + ","
        strSQL = strSQL + "OverFeeAmount =" + Format(cOverFeeAmount, "0.00") + ","
        ' Plain Integer, joined with &. For example, 3 gives CreditDebitType =3.
        strSQL = strSQL & "CreditDebitType =" & lCreditDebitType & ","
        strSQL = strSQL + "AccountCode ='" + G_objService.SB_FormatSQLString(strAccountCode) + "',"
        strSQL = strSQL + "InvoiceCode ='" + G_objService.SB_FormatSQLString(strInvoiceCode) + "',"
        strSQL = strSQL + "CallCode ='" + G_objService.SB_FormatSQLString(strCallCode) + "',"
        strSQL = strSQL + "CheckCode ='" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        strSQL = strSQL & "PayDayCount =" & lPayDayCount & ","
        strSQL = strSQL & "AccBillPayType =" & lAccBillPayType & ","
        strSQL = strSQL & "AccountPayType =" & lAccountPayType & ","
        strSQL = strSQL & "StatusAccountType =" & lStatusAccountType & ","
        strSQL = strSQL + "AccountNote ='" + G_objService.SB_FormatSQLString(strAccountNote) + "',"
        ' Dates are written as quoted text to the second. Fractional seconds are dropped, so a
        ' reload returns the time cut to whole seconds.
        strSQL = strSQL + "MakingDate ='" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "MakingPersonNo ='" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        ' Written from the field like every other date. Nothing here replaces it with the current
        ' time.
        strSQL = strSQL + "LatestDate ='" + Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "LatestPersonNo ='" + G_objService.SB_FormatSQLString(strLatestPersonNo) + "',"
        strSQL = strSQL & "CheckFlag =" & lCheckFlag & ","
        strSQL = strSQL + "CheckDate ='" + Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "CheckPersonNo ='" + G_objService.SB_FormatSQLString(strCheckPersonNo) + "',"
        strSQL = strSQL & "ReceiveFlag =" & lReceiveFlag & ","
        strSQL = strSQL + "ReceiveDate ='" + Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ReceivePersonNo ='" + G_objService.SB_FormatSQLString(strReceivePersonNo) + "',"
        strSQL = strSQL & "OverFlag =" & lOverFlag & ","
        strSQL = strSQL + "OverDate ='" + Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "OverPersonNo ='" + G_objService.SB_FormatSQLString(strOverPersonNo) + "',"
        strSQL = strSQL & "PrintFlag =" & lPrintFlag & ","
        strSQL = strSQL + "PrintDate ='" + Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "PrintPersonNo ='" + G_objService.SB_FormatSQLString(strPrintPersonNo) + "',"
        strSQL = strSQL + "ClassNo ='" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "DepartmentNo ='" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "SubAccountCode ='" + G_objService.SB_FormatSQLString(strSubAccountCode) + "',"
        strSQL = strSQL + "TitleObjectNo ='" + G_objService.SB_FormatSQLString(strTitleObjectNo) + "',"
        strSQL = strSQL + "CancelNote ='" + G_objService.SB_FormatSQLString(strCancelNote) + "',"
        strSQL = strSQL & "InvoiceType =" & lInvoiceType & ","
        strSQL = strSQL & "TransFlag =" & lTransFlag & ","
        strSQL = strSQL + "TransDate ='" + Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' Decimals joined with & are converted with the current culture, and so is Format. The
        ' statement is valid SQL only where that culture's decimal separator is a point; a comma
        ' would split the value into two list items.
        strSQL = strSQL & "AccExchRate =" & cAccExchRate & ","
        strSQL = strSQL + "EstimatePayDate ='" + Format(dtEstimatePayDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL & "AccOP1Flag =" & lAccOP1Flag & ","
        strSQL = strSQL + "AccOP1Date ='" + Format(dtAccOP1Date, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "AccOP1PersonNo ='" + G_objService.SB_FormatSQLString(strAccOP1PersonNo) + "',"
        ' Third of the four rounded amounts. For example, 19.999 is written as 20.00 and 7 as
        ' 7.00.
        strSQL = strSQL + "TotalTaxAmount =" + Format(cTotalTaxAmount, "0.00") + ","
        ' Not rounded. 0.0625 goes out as 0.0625, given a point as decimal separator.
        strSQL = strSQL & "TaxRate =" & cTaxRate & ","
        strSQL = strSQL & "InitCurrType =" & lInitCurrType & ","
        strSQL = strSQL + "InitTotalAmount =" + Format(cInitTotalAmount, "0.00") + ","
        strSQL = strSQL + "VATNote ='" + G_objService.SB_FormatSQLString(strVATNote) + "',"
        strSQL = strSQL + "VATTypeName ='" + G_objService.SB_FormatSQLString(strVATTypeName) + "',"
        strSQL = strSQL & "AccInnerType =" & lAccInnerType & ","
        strSQL = strSQL + "FeeDesc ='" + G_objService.SB_FormatSQLString(strFeeDesc) + "',"
        strSQL = strSQL & "VoucherCode =" & lVoucherCode & ","
        ' A cleared InvoID is written as InvoID =-1.
        strSQL = strSQL & "InvoID =" & lInvoID & ","
        strSQL = strSQL & "FinCloseFlag =" & lFinCloseFlag & ","
        strSQL = strSQL + "FinCloseDate ='" + Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "FinClosePersonNo ='" + G_objService.SB_FormatSQLString(strFinClosePersonNo) + "',"
        strSQL = strSQL & "FinOverFlag =" & lFinOverFlag & ","
        strSQL = strSQL + "FinOverDate ='" + Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "FinOverPersonNo ='" + G_objService.SB_FormatSQLString(strFinOverPersonNo) + "',"
        strSQL = strSQL & "AccVoucherID =" & lAccVoucherID & ","
        strSQL = strSQL & "CheckNoteID =" & lCheckNoteID & ","
        strSQL = strSQL & "CheckAmount =" & cCheckAmount & ","
        strSQL = strSQL & "TruckBillID =" & lTruckBillID & ","
        strSQL = strSQL & "CarBillID =" & lCarBillID & ","
        strSQL = strSQL + "FeeObjectNo ='" + G_objService.SB_FormatSQLString(strFeeObjectNo) + "',"
        ' Unit is written unrounded, so 2.5 goes out as Unit =2.5.
        strSQL = strSQL & "Unit =" & cUnit & ","
        strSQL = strSQL & "UnitPrice =" & cUnitPrice & ","
        strSQL = strSQL & "ExchangeRate =" & cExchangeRate & ","
        strSQL = strSQL & "CustomTaxRate =" & cCustomTaxRate & ","
        strSQL = strSQL & "TaxAmount =" & cTaxAmount & ","
        strSQL = strSQL + "PrintFeeName ='" + G_objService.SB_FormatSQLString(strPrintFeeName) + "',"
        strSQL = strSQL & "UnitType =" & lUnitType & ","
        strSQL = strSQL & "InitAmount =" & cInitAmount & ","
        strSQL = strSQL & "InitExchangeRate =" & cInitExchangeRate & ","
        strSQL = strSQL & "DistributeType =" & lDistributeType & ","
        strSQL = strSQL + "OverNote ='" + G_objService.SB_FormatSQLString(strOverNote) + "',"
        strSQL = strSQL & "PrintAmount =" & cPrintAmount & ","
        strSQL = strSQL + "SectionNo ='" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        strSQL = strSQL & "CheckNoteID2 =" & lCheckNoteID2 & ","
        strSQL = strSQL & "TaxFeeAmount =" & cTaxFeeAmount & ","
        strSQL = strSQL & "UnitCount =" & lUnitCount & ","
        strSQL = strSQL & "Receivable =" & lReceivable & ","
        strSQL = strSQL & "Payable =" & lPayable & ","
        strSQL = strSQL & "NoTaxFeeAmount =" & cNoTaxFeeAmount & ","
        strSQL = strSQL & "TaxMoney =" & lTaxMoney & ","
        strSQL = strSQL + "FeeChkCode ='" + G_objService.SB_FormatSQLString(strFeeChkCode) + "',"
        strSQL = strSQL & "OverFee =" & lOverFee & ","
        strSQL = strSQL & "TotalProfit =" & cTotalProfit & ","
        strSQL = strSQL & "IncomeRMB =" & cIncomeRMB & ","
        strSQL = strSQL & "CostRMB =" & cCostRMB & ","
        strSQL = strSQL & "ProfitRMB =" & cProfitRMB & ","
        strSQL = strSQL & "USDExchangeRate =" & cUSDExchangeRate & ","
        strSQL = strSQL & "IncomeUSD =" & cIncomeUSD & ","
        strSQL = strSQL & "CostUSD =" & cCostUSD & ","
        strSQL = strSQL & "ProfitUSD =" & cProfitUSD & ","
        strSQL = strSQL & "ProfitID =" & lProfitID & ","
        strSQL = strSQL & "ConfirmFlag =" & lConfirmFlag & ","
        strSQL = strSQL + "ConfirmDate ='" + Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "ConfirmPersonNo ='" + G_objService.SB_FormatSQLString(strConfirmPersonNo) + "',"
        strSQL = strSQL & "PayFlag =" & lPayFlag & ","
        strSQL = strSQL & "InnerFeeType =" & lInnerFeeType & ","
        strSQL = strSQL + "PayDate ='" + Format(dtPayDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "PayPersonNo ='" + G_objService.SB_FormatSQLString(strPayPersonNo) + "',"
        strSQL = strSQL & "PaidAmount =" & cPaidAmount & ","
        strSQL = strSQL + "FeeTypeNo ='" + G_objService.SB_FormatSQLString(strFeeTypeNo) + "',"
        ' A cleared object writes TaxRateType =1000.
        strSQL = strSQL & "TaxRateType =" & lTaxRateType & ","
        strSQL = strSQL + "Zhangqi ='" + G_objService.SB_FormatSQLString(strZhangqi) + "',"
        strSQL = strSQL + "Costcenter ='" + G_objService.SB_FormatSQLString(strCostcenter) + "',"
        strSQL = strSQL + "CostBranchNo ='" + G_objService.SB_FormatSQLString(strCostBranchNo) + "',"
        strSQL = strSQL + "FeeAPACode ='" + G_objService.SB_FormatSQLString(strFeeAPACode) + "',"
        strSQL = strSQL + "CHKNumber ='" + G_objService.SB_FormatSQLString(strCHKNumber) + "',"
        strSQL = strSQL + "APANumber ='" + G_objService.SB_FormatSQLString(strAPANumber) + "',"
        strSQL = strSQL & "ExternalAuthority =" & lExternalAuthority & ","
        strSQL = strSQL + "LockFeeDate ='" + Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL & "InnerType =" & lInnerType & ","
        strSQL = strSQL & "MgrcostFeeFlag =" & lMgrcostFeeFlag & ","
        strSQL = strSQL + "MgrcostFeeTypeNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeTypeNo) + "',"
        strSQL = strSQL + "MgrcostFeeRemark ='" + G_objService.SB_FormatSQLString(strMgrcostFeeRemark) + "',"
        strSQL = strSQL + "MgrcostFeeDepartmentNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeDepartmentNo) + "',"
        strSQL = strSQL + "MgrcostFeeSessionNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeSessionNo) + "',"
        strSQL = strSQL + "MgrcostFeeUserNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeUserNo) + "',"
        strSQL = strSQL + "MgrcostFeeCostCenterNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeCostCenterNo) + "',"
        strSQL = strSQL + "MgrcostFeeObjectNo ='" + G_objService.SB_FormatSQLString(strMgrcostFeeObjectNo) + "',"
        strSQL = strSQL & "FinItemProjectType =" & lFinItemProjectType & ","
        strSQL = strSQL & "AccFeeCategoryType =" & lAccFeeCategoryType & ","
        strSQL = strSQL & "OldInvoID =" & lOldInvoID & ","
        strSQL = strSQL & "TranseferType =" & lTranseferType & ","
        strSQL = strSQL & "SXFeeFlag =" & lSXFeeFlag & ","
        strSQL = strSQL & "YSFeeChkFlag =" & lYSFeeChkFlag & ","
        strSQL = strSQL & "RedFlag =" & lRedFlag & ","
        strSQL = strSQL + "RedDate ='" + Format(dtRedDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "RedPersonNo ='" + G_objService.SB_FormatSQLString(strRedPersonNo) + "',"
        ' The last column has no trailing comma. A column added after it must also add the comma
        ' here.
        strSQL = strSQL & "ProInvoceID =" & lProInvoceID & ""
        ' AccountID is the only condition. An object still at -1 matches no stored row.
        strSQL = strSQL & " Where AccountID =" & lAccountID
        ' The statement ends without a semicolon.
        GetUpdateSQL = strSQL

    End Function

    ''' <summary>
    ''' Builds an INSERT naming every column except AccountID, which the database assigns.
    ''' </summary>
    Public Function GetInsertSQL() As String

        Dim strSQL As String
        ' Column names come first and values second. AccountID is in neither list.
        strSQL = "Insert Into SvcAccount ("
        strSQL = strSQL + "OrderBillID,"
        strSQL = strSQL + "HBillID,"
        strSQL = strSQL + "AccountType,"
        strSQL = strSQL + "CurrencyType,"
        strSQL = strSQL + "AccountObjectNo,"
        strSQL = strSQL + "ObjectName,"
        strSQL = strSQL + "TotalFeeAmount,"
        strSQL = strSQL + "OverFeeAmount,"
        strSQL = strSQL + "CreditDebitType,"
        strSQL = strSQL + "AccountCode,"
        strSQL = strSQL + "InvoiceCode,"
        strSQL = strSQL + "CallCode,"
        strSQL = strSQL + "CheckCode,"
        strSQL = strSQL + "PayDayCount,"
        strSQL = strSQL + "AccBillPayType,"
        strSQL = strSQL + "AccountPayType,"
        strSQL = strSQL + "StatusAccountType,"
        strSQL = strSQL + "AccountNote,"
        strSQL = strSQL + "MakingDate,"
        strSQL = strSQL + "MakingPersonNo,"
        strSQL = strSQL + "LatestDate,"
        strSQL = strSQL + "LatestPersonNo,"
        strSQL = strSQL + "CheckFlag,"
        strSQL = strSQL + "CheckDate,"
        strSQL = strSQL + "CheckPersonNo,"
        strSQL = strSQL + "ReceiveFlag,"
        strSQL = strSQL + "ReceiveDate,"
        strSQL = strSQL + "ReceivePersonNo,"
        strSQL = strSQL + "OverFlag,"
        strSQL = strSQL + "OverDate,"
        strSQL = strSQL + "OverPersonNo,"
        strSQL = strSQL + "PrintFlag,"
        strSQL = strSQL + "PrintDate,"
        strSQL = strSQL + "PrintPersonNo,"
        strSQL = strSQL + "ClassNo,"
        strSQL = strSQL + "DepartmentNo,"
        strSQL = strSQL + "SubAccountCode,"
        strSQL = strSQL + "TitleObjectNo,"
        strSQL = strSQL + "CancelNote,"
        strSQL = strSQL + "InvoiceType,"
        strSQL = strSQL + "TransFlag,"
        strSQL = strSQL + "TransDate,"
        strSQL = strSQL + "AccExchRate,"
        strSQL = strSQL + "EstimatePayDate,"
        strSQL = strSQL + "AccOP1Flag,"
        strSQL = strSQL + "AccOP1Date,"
        strSQL = strSQL + "AccOP1PersonNo,"
        strSQL = strSQL + "TotalTaxAmount,"
        strSQL = strSQL + "TaxRate,"
        strSQL = strSQL + "InitCurrType,"
        strSQL = strSQL + "InitTotalAmount,"
        strSQL = strSQL + "VATNote,"
        strSQL = strSQL + "VATTypeName,"
        strSQL = strSQL + "AccInnerType,"
        strSQL = strSQL + "FeeDesc,"
        strSQL = strSQL + "VoucherCode,"
        strSQL = strSQL + "InvoID,"
        strSQL = strSQL + "FinCloseFlag,"
        strSQL = strSQL + "FinCloseDate,"
        strSQL = strSQL + "FinClosePersonNo,"
        strSQL = strSQL + "FinOverFlag,"
        strSQL = strSQL + "FinOverDate,"
        strSQL = strSQL + "FinOverPersonNo,"
        strSQL = strSQL + "AccVoucherID,"
        strSQL = strSQL + "CheckNoteID,"
        strSQL = strSQL + "CheckAmount,"
        strSQL = strSQL + "TruckBillID,"
        strSQL = strSQL + "CarBillID,"
        strSQL = strSQL + "FeeObjectNo,"
        strSQL = strSQL + "Unit,"
        strSQL = strSQL + "UnitPrice,"
        strSQL = strSQL + "ExchangeRate,"
        strSQL = strSQL + "CustomTaxRate,"
        strSQL = strSQL + "TaxAmount,"
        strSQL = strSQL + "PrintFeeName,"
        strSQL = strSQL + "UnitType,"
        strSQL = strSQL + "InitAmount,"
        strSQL = strSQL + "InitExchangeRate,"
        strSQL = strSQL + "DistributeType,"
        strSQL = strSQL + "OverNote,"
        strSQL = strSQL + "PrintAmount,"
        strSQL = strSQL + "SectionNo,"
        strSQL = strSQL + "CheckNoteID2,"
        strSQL = strSQL + "TaxFeeAmount,"
        strSQL = strSQL + "UnitCount,"
        strSQL = strSQL + "Receivable,"
        strSQL = strSQL + "Payable,"
        strSQL = strSQL + "NoTaxFeeAmount,"
        strSQL = strSQL + "TaxMoney,"
        strSQL = strSQL + "FeeChkCode,"
        strSQL = strSQL + "OverFee,"
        strSQL = strSQL + "TotalProfit,"
        strSQL = strSQL + "IncomeRMB,"
        strSQL = strSQL + "CostRMB,"
        strSQL = strSQL + "ProfitRMB,"
        strSQL = strSQL + "USDExchangeRate,"
        strSQL = strSQL + "IncomeUSD,"
        strSQL = strSQL + "CostUSD,"
        strSQL = strSQL + "ProfitUSD,"
        strSQL = strSQL + "ProfitID,"
        strSQL = strSQL + "ConfirmFlag,"
        strSQL = strSQL + "ConfirmDate,"
        strSQL = strSQL + "ConfirmPersonNo,"
        strSQL = strSQL + "PayFlag,"
        strSQL = strSQL + "InnerFeeType,"
        strSQL = strSQL + "PayDate,"
        strSQL = strSQL + "PayPersonNo,"
        strSQL = strSQL + "PaidAmount,"
        strSQL = strSQL + "FeeTypeNo,"
        strSQL = strSQL + "TaxRateType,"
        strSQL = strSQL + "Zhangqi,"
        strSQL = strSQL + "Costcenter,"
        strSQL = strSQL + "CostBranchNo,"
        strSQL = strSQL + "FeeAPACode,"
        strSQL = strSQL + "CHKNumber,"
        strSQL = strSQL + "APANumber,"
        strSQL = strSQL + "ExternalAuthority,"
        strSQL = strSQL + "LockFeeDate,"
        strSQL = strSQL + "InnerType,"
        strSQL = strSQL + "MgrcostFeeFlag,"
        strSQL = strSQL + "MgrcostFeeTypeNo,"
        strSQL = strSQL + "MgrcostFeeRemark,"
        strSQL = strSQL + "MgrcostFeeDepartmentNo,"
        strSQL = strSQL + "MgrcostFeeSessionNo,"
        strSQL = strSQL + "MgrcostFeeUserNo,"
        strSQL = strSQL + "MgrcostFeeCostCenterNo,"
        strSQL = strSQL + "MgrcostFeeObjectNo,"
        strSQL = strSQL + "FinItemProjectType,"
        strSQL = strSQL + "AccFeeCategoryType,"
        strSQL = strSQL + "OldInvoID,"
        strSQL = strSQL + "TranseferType,"
        strSQL = strSQL + "SXFeeFlag,"
        strSQL = strSQL + "YSFeeChkFlag,"
        strSQL = strSQL + "RedFlag,"
        strSQL = strSQL + "RedDate,"
        strSQL = strSQL + "RedPersonNo,"
        ' ProInvoceID closes the column list with no comma. The values list mirrors this at its
        ' end.
        strSQL = strSQL + "ProInvoceID"
        ' Values follow exactly the column order above. Adding, removing or moving a column needs
        ' the same change in both lists. A mismatch either fails or stores values under the wrong
        ' columns.
        strSQL = strSQL + ") Values("
        ' Integers joined with & give plain digits, and -1 for link IDs that were never set.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lHBillID & ","
        strSQL = strSQL & lAccountType & ","
        strSQL = strSQL & lCurrencyType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strAccountObjectNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strObjectName) + "',"
        ' Same two-decimal rounding as in GetUpdateSQL, on the same four amount fields.
        strSQL = strSQL + Format(cTotalFeeAmount, "0.00") + ","
        strSQL = strSQL + Format(cOverFeeAmount, "0.00") + ","
        strSQL = strSQL & lCreditDebitType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strAccountCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strInvoiceCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCallCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCheckCode) + "',"
        strSQL = strSQL & lPayDayCount & ","
        strSQL = strSQL & lAccBillPayType & ","
        strSQL = strSQL & lAccountPayType & ","
        strSQL = strSQL & lStatusAccountType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strAccountNote) + "',"
        ' Same Format pattern as GetUpdateSQL. A time of 2:05:30 PM goes in as 14:05:30, because
        ' HH is the 24-hour hour.
        strSQL = strSQL + "'" + Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMakingPersonNo) + "',"
        strSQL = strSQL + "'" + Format(dtLatestDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strLatestPersonNo) + "',"
        strSQL = strSQL & lCheckFlag & ","
        strSQL = strSQL + "'" + Format(dtCheckDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCheckPersonNo) + "',"
        strSQL = strSQL & lReceiveFlag & ","
        strSQL = strSQL + "'" + Format(dtReceiveDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strReceivePersonNo) + "',"
        strSQL = strSQL & lOverFlag & ","
        strSQL = strSQL + "'" + Format(dtOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOverPersonNo) + "',"
        strSQL = strSQL & lPrintFlag & ","
        strSQL = strSQL + "'" + Format(dtPrintDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strPrintPersonNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strClassNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strDepartmentNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSubAccountCode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strTitleObjectNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCancelNote) + "',"
        strSQL = strSQL & lInvoiceType & ","
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL + "'" + Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") + "',"
        ' Unrounded, as in the update. A rate of 6.8 goes in as 6.8.
        strSQL = strSQL & cAccExchRate & ","
        strSQL = strSQL + "'" + Format(dtEstimatePayDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL & lAccOP1Flag & ","
        strSQL = strSQL + "'" + Format(dtAccOP1Date, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strAccOP1PersonNo) + "',"
        strSQL = strSQL + Format(cTotalTaxAmount, "0.00") + ","
        strSQL = strSQL & cTaxRate & ","
        strSQL = strSQL & lInitCurrType & ","
        strSQL = strSQL + Format(cInitTotalAmount, "0.00") + ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strVATNote) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strVATTypeName) + "',"
        strSQL = strSQL & lAccInnerType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFeeDesc) + "',"
        strSQL = strSQL & lVoucherCode & ","
        strSQL = strSQL & lInvoID & ","
        strSQL = strSQL & lFinCloseFlag & ","
        strSQL = strSQL + "'" + Format(dtFinCloseDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFinClosePersonNo) + "',"
        strSQL = strSQL & lFinOverFlag & ","
        strSQL = strSQL + "'" + Format(dtFinOverDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFinOverPersonNo) + "',"
        strSQL = strSQL & lAccVoucherID & ","
        strSQL = strSQL & lCheckNoteID & ","
        strSQL = strSQL & cCheckAmount & ","
        strSQL = strSQL & lTruckBillID & ","
        strSQL = strSQL & lCarBillID & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFeeObjectNo) + "',"
        strSQL = strSQL & cUnit & ","
        strSQL = strSQL & cUnitPrice & ","
        strSQL = strSQL & cExchangeRate & ","
        strSQL = strSQL & cCustomTaxRate & ","
        strSQL = strSQL & cTaxAmount & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strPrintFeeName) + "',"
        strSQL = strSQL & lUnitType & ","
        strSQL = strSQL & cInitAmount & ","
        strSQL = strSQL & cInitExchangeRate & ","
        strSQL = strSQL & lDistributeType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strOverNote) + "',"
        strSQL = strSQL & cPrintAmount & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strSectionNo) + "',"
        strSQL = strSQL & lCheckNoteID2 & ","
        strSQL = strSQL & cTaxFeeAmount & ","
        strSQL = strSQL & lUnitCount & ","
        strSQL = strSQL & lReceivable & ","
        strSQL = strSQL & lPayable & ","
        strSQL = strSQL & cNoTaxFeeAmount & ","
        strSQL = strSQL & lTaxMoney & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFeeChkCode) + "',"
        strSQL = strSQL & lOverFee & ","
        strSQL = strSQL & cTotalProfit & ","
        strSQL = strSQL & cIncomeRMB & ","
        strSQL = strSQL & cCostRMB & ","
        strSQL = strSQL & cProfitRMB & ","
        strSQL = strSQL & cUSDExchangeRate & ","
        strSQL = strSQL & cIncomeUSD & ","
        strSQL = strSQL & cCostUSD & ","
        strSQL = strSQL & cProfitUSD & ","
        strSQL = strSQL & lProfitID & ","
        strSQL = strSQL & lConfirmFlag & ","
        strSQL = strSQL + "'" + Format(dtConfirmDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strConfirmPersonNo) + "',"
        strSQL = strSQL & lPayFlag & ","
        strSQL = strSQL & lInnerFeeType & ","
        strSQL = strSQL + "'" + Format(dtPayDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strPayPersonNo) + "',"
        strSQL = strSQL & cPaidAmount & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFeeTypeNo) + "',"
        ' Sits after FeeTypeNo here, exactly as in the column list above. Moving one without the
        ' other shifts every later value.
        strSQL = strSQL & lTaxRateType & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strZhangqi) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCostcenter) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCostBranchNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strFeeAPACode) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strCHKNumber) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strAPANumber) + "',"
        strSQL = strSQL & lExternalAuthority & ","
        strSQL = strSQL + "'" + Format(dtLockFeeDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL & lInnerType & ","
        strSQL = strSQL & lMgrcostFeeFlag & ","
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeTypeNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeRemark) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeDepartmentNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeSessionNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeUserNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeCostCenterNo) + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strMgrcostFeeObjectNo) + "',"
        strSQL = strSQL & lFinItemProjectType & ","
        strSQL = strSQL & lAccFeeCategoryType & ","
        strSQL = strSQL & lOldInvoID & ","
        strSQL = strSQL & lTranseferType & ","
        strSQL = strSQL & lSXFeeFlag & ","
        strSQL = strSQL & lYSFeeChkFlag & ","
        strSQL = strSQL & lRedFlag & ","
        strSQL = strSQL + "'" + Format(dtRedDate, "yyyy-MM-dd HH:mm:ss") + "',"
        strSQL = strSQL + "'" + G_objService.SB_FormatSQLString(strRedPersonNo) + "',"
        ' Last value with no trailing comma, matching ProInvoceID at the end of the column list.
        strSQL = strSQL & lProInvoceID & ""
        ' Closes the Values list. The statement is returned without a semicolon.
        strSQL = strSQL + ")"
        GetInsertSQL = strSQL

    End Function

    ''' <summary>
    ''' Resets every field to its default by direct assignment. No setter runs, so nothing marks the
    ''' object changed apart from the New status set below.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' ClearData always ends with status New, so clearing a loaded object turns the next
        ' SaveToDB into an insert.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New
        ' -1 means not stored. LoadFromDB, CopyFromDB and Delete treat any negative key as "no
        ' row".
        lAccountID = -1
        ' Link IDs to other records start at -1. These are OrderBillID, HBillID, InvoID,
        ' AccVoucherID, CheckNoteID, CheckNoteID2, TruckBillID, CarBillID, ProfitID and OldInvoID.
        ' Each is written as -1 when never set.
        lOrderBillID = -1
        lHBillID = -1
        ' Plain type codes and flags start at 0, unlike the link IDs set to -1 above.
        lAccountType = 0
        lCurrencyType = 0
        ' Strings start as empty strings rather than Nothing, so each builder passes
        ' SB_FormatSQLString a string value.
        strAccountObjectNo = ""
        strObjectName = ""
        ' Amounts start at 0. The four rounded ones are written as 0.00 and the rest as 0.
        cTotalFeeAmount = 0
        cOverFeeAmount = 0
        lCreditDebitType = 0
        strAccountCode = ""
        strInvoiceCode = ""
        strCallCode = ""
        strCheckCode = ""
        lPayDayCount = 0
        lAccBillPayType = 0
        lAccountPayType = 0
        lStatusAccountType = 0
        strAccountNote = ""
        ' Dates start at 1 Jan 1900 instead of 0001-01-01. A date never set is saved as
        ' '1900-01-01 00:00:00'.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtLatestDate = CDate("1900-01-01")
        strLatestPersonNo = ""
        lCheckFlag = 0
        dtCheckDate = CDate("1900-01-01")
        strCheckPersonNo = ""
        lReceiveFlag = 0
        dtReceiveDate = CDate("1900-01-01")
        strReceivePersonNo = ""
        lOverFlag = 0
        dtOverDate = CDate("1900-01-01")
        strOverPersonNo = ""
        lPrintFlag = 0
        dtPrintDate = CDate("1900-01-01")
        strPrintPersonNo = ""
        strClassNo = ""
        strDepartmentNo = ""
        strSubAccountCode = ""
        strTitleObjectNo = ""
        strCancelNote = ""
        lInvoiceType = 0
        lTransFlag = 0
        dtTransDate = CDate("1900-01-01")
        ' A rate of 0 is stored as 0. Nothing here substitutes 1 for an unset exchange rate.
        cAccExchRate = 0
        dtEstimatePayDate = CDate("1900-01-01")
        lAccOP1Flag = 0
        dtAccOP1Date = CDate("1900-01-01")
        strAccOP1PersonNo = ""
        cTotalTaxAmount = 0
        cTaxRate = 0
        lInitCurrType = 0
        cInitTotalAmount = 0
        strVATNote = ""
        strVATTypeName = ""
        lAccInnerType = 0
        strFeeDesc = ""
        lVoucherCode = 0
        ' InvoID joins the -1 group of link IDs, while VoucherCode just above starts at 0.
        lInvoID = -1
        lFinCloseFlag = 0
        dtFinCloseDate = CDate("1900-01-01")
        strFinClosePersonNo = ""
        lFinOverFlag = 0
        dtFinOverDate = CDate("1900-01-01")
        strFinOverPersonNo = ""
        lAccVoucherID = -1
        lCheckNoteID = -1
        cCheckAmount = 0
        lTruckBillID = -1
        lCarBillID = -1
        strFeeObjectNo = ""
        cUnit = 0
        cUnitPrice = 0
        cExchangeRate = 0
        cCustomTaxRate = 0
        cTaxAmount = 0
        strPrintFeeName = ""
        lUnitType = 0
        cInitAmount = 0
        cInitExchangeRate = 0
        lDistributeType = 0
        strOverNote = ""
        cPrintAmount = 0
        strSectionNo = ""
        lCheckNoteID2 = -1
        cTaxFeeAmount = 0
        lUnitCount = 0
        lReceivable = 0
        lPayable = 0
        cNoTaxFeeAmount = 0
        lTaxMoney = 0
        strFeeChkCode = ""
        lOverFee = 0
        cTotalProfit = 0
        cIncomeRMB = 0
        cCostRMB = 0
        cProfitRMB = 0
        cUSDExchangeRate = 0
        cIncomeUSD = 0
        cCostUSD = 0
        cProfitUSD = 0
        lProfitID = -1
        lConfirmFlag = 0
        dtConfirmDate = CDate("1900-01-01")
        strConfirmPersonNo = ""
        lPayFlag = 0
        lInnerFeeType = 0
        dtPayDate = CDate("1900-01-01")
        strPayPersonNo = ""
        cPaidAmount = 0
        strFeeTypeNo = ""
        ' The default here is 1000, not 0 like the other type codes. A new line saved without
        ' setting TaxRateType stores 1000.
        lTaxRateType = 1000
        strZhangqi = ""
        strCostcenter = ""
        strCostBranchNo = ""
        strFeeAPACode = ""
        strCHKNumber = ""
        strAPANumber = ""
        lExternalAuthority = 0
        dtLockFeeDate = CDate("1900-01-01")
        lInnerType = 0
        lMgrcostFeeFlag = 0
        strMgrcostFeeTypeNo = ""
        strMgrcostFeeRemark = ""
        strMgrcostFeeDepartmentNo = ""
        strMgrcostFeeSessionNo = ""
        strMgrcostFeeUserNo = ""
        strMgrcostFeeCostCenterNo = ""
        strMgrcostFeeObjectNo = ""
        lFinItemProjectType = 0
        lAccFeeCategoryType = 0
        lOldInvoID = -1
        lTranseferType = 0
        lSXFeeFlag = 0
        lYSFeeChkFlag = 0
        lRedFlag = 0
        dtRedDate = CDate("1900-01-01")
        strRedPersonNo = ""
        ' ProInvoceID defaults to 0, while the other link IDs here default to -1. Code testing for
        ' "no link" must allow for both.
        lProInvoceID = 0
    End Sub


    ''' <summary>
    ''' Called only from New. It clears the object to the defaults in ClearData.
    ''' </summary>
    Private Sub SetDefaultNew()

        ' ClearData is called with its parameter left at False.
        Call ClearData()

    End Sub

    ''' <summary>
    ''' Only Ready moves to Change here. A New object stays New after edits, so SaveToDB still
    ''' inserts it. A Change object needs no further marking. A Deleted object is left alone, so
    ''' SaveToDB keeps refusing it.
    ''' </summary>
    Private Sub ChangeObjStatus()
        ' Only the status at the moment of an edit matters. The first edit on a Ready object flips
        ' it, and later edits find Change and leave it.
        Select Case lObjStatus
            ' New is left untouched so SaveToDB stays on the INSERT path. Marking it Change would
            ' send an UPDATE whose Where clause names AccountID -1.
            Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_New
            ' Change stays Change. Further edits only add to the values the next full UPDATE will
            ' send.
            Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Change
            ' Ready means the fields match the stored row. The first property edit after a load or
            ' save flips it, so the next SaveToDB sends an UPDATE instead of doing nothing.
            Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Ready
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Change
            ' Edits do not change a Deleted status. SaveToDB reaches its Case Else for it and
            ' returns False.
            Case CalvoBex.SysConst.SysObjStatusConstants.eObjStatus_Deleted
        End Select

    End Sub

End Class
