' Holds one row of the FinVoucher table in private fields and moves it between memory and the
' database through the service object handed to SetService, which every load, save, delete and
' SQL-building method then uses. LoadFromDB reads a row by VoucherID through LoadDataFromDB,
' SaveToDB writes it back with text from GetInsertSQL or GetUpdateSQL, and Delete removes it. The
' lObjStatus field ties them together: ClearData sets NEWDATA, a successful load or save sets
' EXISTINGDATA, and each setter that really changes a value calls ChangeObjStatus, turning
' EXISTINGDATA into EDITDATA. That status decides whether SaveToDB inserts, updates or does
' nothing.
Partial Public Class FinVoucher
    Inherits CalvoBex.SysBaseCargo


    ''' <summary>
    ''' A new object starts through SetDefaultNew, so it is NEWDATA with VoucherID -1, dates at
    ''' 1900-01-01, empty strings and zero or -1 numbers, and a first SaveToDB inserts it.
    ''' </summary>
    Public Sub New()
        SetDefaultNew()
    End Sub

    'SetService
    Public Function SetService(ByRef objSvc As CalvoBex.SysServer) As Boolean
        ' The service is taken only while it reports an open connection, so a disconnected server
        ' can never become the one every later database call goes through.
        If objSvc.DB_IsConnect() = True Then
            ' The reference is stored in the inherited G_objService. LoadFromDB, SaveToDB, Delete
            ' and both SQL builders all call through it, so SetService has to succeed before any
            ' of them is used.
            G_objService = objSvc
            Return True
        Else
            ' On a closed connection the earlier service, if any, stays in place and the caller
            ' only gets False, with no text added to ErrorMessage.
            Return False
        End If

    End Function
#Region "Property and Field"

    ' Property and Field
    Private lObjStatus As CalvoBex.SysConst.SysObjStatusConstants
    ''' <summary>
    ''' Collects failure text for ErrorMessage. The load, save and delete paths append to it rather
    ''' than replace it, so text from earlier failures stays in front of newer messages.
    ''' </summary>
    Private strErrorMsg As String

    ''' <summary>
    ''' Key of the row this object stands for. -1 means no row, as set by ClearData and by the copy
    ''' path, and SaveToDB replaces it with the ID returned by the insert.
    ''' </summary>
    Private lVoucherID As Integer

    ''' <summary>
    ''' Each field below mirrors the FinVoucher column of the same name. LoadDataFromDB fills it,
    ''' GetInsertSQL and GetUpdateSQL write it out, and ClearData resets it, so a new column must be
    ''' added in all four places.
    ''' </summary>
    Private dtMakingDate As Date                                 ' DateTime
    Private strMakingPersonNo As String                          ' String(15)
    Private dtVoucherDate As Date                                ' DateTime
    Private strVoucherCode As String                             ' String(30)
    Private strVoucherNote As String                             ' String(200)
    Private lOrderBillID As Integer                              ' Integer         =	-1
    Private lVoucherType As Integer                              ' Integer         =	0
    Private lTransFlag As Integer                                ' Integer         =	0
    Private dtTransDate As Date                                  ' DateTime
    ''' <summary>
    ''' The Decimal fields are filled through SB_MyVal on load and are written into the SQL
    ''' unquoted, with the scale given in the trailing note.
    ''' </summary>
    Private cUSDExchangRate As Decimal                           ' Decimal  8         =	0
    Private cVPayFeeAmount As Decimal                            ' Decimal  14         =	0
    Private cVOverFeeAmount As Decimal                           ' Decimal  14         =	0
    Private strSubVoucherCode As String                          ' String(8)
    Private strVoucherObjNo As String                            ' String(30)
    Private strVoucherBankNo As String                           ' String(30)
    Private strVInvoCode As String                               ' String(8)
    Private strVOverCode As String                               ' String(30)
    Private lVPayType As Integer                                 ' Integer         =	0
    Private lVCurrType As Integer                                ' Integer         =	0
    Private lVCdtDbtType As Integer                              ' Integer         =	0
    Private lVOverFlag As Integer                                ' Integer         =	0
    Private dtVOverDate As Date                                  ' DateTime
    Private strVOverPersonNo As String                           ' String(15)
    Private strDepartmentNo As String                            ' String(30)
    Private cVPayMakeAmount As Decimal                           ' Decimal  14         =	0
    Private cVInitFeeAmount As Decimal                           ' Decimal  14         =	0
    Private cVBankFeeAmount As Decimal                           ' Decimal  14         =	0
    Private lVInitCurrType As Integer                            ' Integer         =	0
    Private lVoucherStatus As Integer                            ' Integer         =	0
    Private cVPayMakeCreditAmount As Decimal                     ' Decimal  14         =	0
    Private lVoucherBizType As Integer                           ' Integer         =	0
    Private lVoucherFinType As Integer                           ' Integer         =	0
    Private cExchLostAmount As Decimal                           ' Decimal  14         =	0
    Private lAccountID As Integer                                ' Integer         =	-1
    Private cPrePayAmount As Decimal                             ' Decimal  14         =	0
    Private strSectionNo As String                               ' String(30)
    Private lVBalanceType As Integer                             ' Integer         =	0
    Private lVBankFeeCurrType As Integer                         ' Integer         =	0
    Private cTaxpayment As Decimal                               ' Decimal  14         =	0
    Private strLastPersonNo As String                            ' String(15)
    Private dtLastDate As Date                                   ' DateTime
    Private lVConfirmFlag As Integer                             ' Integer         =	0
    Private strVConfirmPersonNo As String                        ' String(15)
    Private dtVConfirmDate As Date                               ' DateTime
    Private cVInterestRevenue As Decimal                         ' Decimal  14         =	0
    Private strTransPersonNo As String                           ' String(30)
    Private lSourceType As Integer                               ' Integer         =	0
    ''' <summary>
    ''' These flag columns have no default in the trailing notes; ClearData sets each of them to 0.
    ''' </summary>
    Private lISFMSFlag As Integer                                ' Integer
    Private lISTMSFlag As Integer                                ' Integer
    Private lISWMSFlag As Integer                                ' Integer
    Private lISCMSFlag As Integer                                ' Integer
    Private lISFTMSFlag As Integer                               ' Integer
    Private lISOtherFlag1 As Integer                             ' Integer
    Private lISOtherFlag2 As Integer                             ' Integer

    ''' <summary>
    ''' The setter changes the state directly and does not go through ChangeObjStatus. Forcing
    ''' EXISTINGDATA makes SaveToDB return True without writing, and forcing EDITDATA makes it issue
    ''' an UPDATE for the current VoucherID.
    ''' </summary>
    Public Property ObjStatus() As CalvoBex.SysConst.SysObjStatusConstants
        Set(ByVal value As CalvoBex.SysConst.SysObjStatusConstants)
            If lObjStatus = value Then Exit Property
            lObjStatus = value
        End Set
        Get
            Return lObjStatus
        End Get
    End Property

    ''' <summary>
    ''' Read-only view of the accumulated error text. No shown method clears it, so a caller that
    ''' wants only the latest failure must compare it before and after the call.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Return strErrorMsg
        End Get

    End Property

    ''' <summary>
    ''' Unlike the column properties, this setter has no equality check and never marks the object
    ''' edited. Setting VoucherID to 5 on a NEWDATA object still makes SaveToDB insert, and the
    ''' returned ID then overwrites the 5.
    ''' </summary>
    Public Property VoucherID() As Integer
        Set(ByVal value As Integer)
            ' The value becomes the default key for LoadFromDB, CopyFromDB and Delete and the
            ' WHERE key in GetUpdateSQL.
            lVoucherID = value
        End Set
        Get
            Return lVoucherID
        End Get
    End Property

    ''' <summary>
    ''' Each column property follows the same pattern: an equal value exits early, and any other
    ''' value is stored and then reported to ChangeObjStatus.
    ''' </summary>
    Public Property MakingDate() As Date                                 ' DateTime
        Set(ByVal value As Date)
            ' Returning before ChangeObjStatus keeps a loaded, unchanged object in EXISTINGDATA,
            ' so writing the same date back does not cause an UPDATE.
            If dtMakingDate = value Then Exit Property
            dtMakingDate = value
            ' Called after the assignment on every real change; an EXISTINGDATA object becomes
            ' EDITDATA here, while NEWDATA and EDITDATA objects keep their state.
            ChangeObjStatus()
        End Set
        Get
            Return dtMakingDate
        End Get
    End Property

    Public Property MakingPersonNo() As String                          ' String(15)
        Set(ByVal value As String)
            ' VB string equality treats Nothing and "" as equal, so assigning Nothing to a field
            ' holding "" exits here and leaves the status unchanged.
            If strMakingPersonNo = value Then Exit Property
            strMakingPersonNo = value
            ' A changed person number marks a loaded voucher as edited just like any other column.
            ChangeObjStatus()
        End Set
        Get
            Return strMakingPersonNo
        End Get
    End Property

    Public Property VoucherDate() As Date                                ' DateTime
        Set(ByVal value As Date)
            If dtVoucherDate = value Then Exit Property
            dtVoucherDate = value
            ChangeObjStatus()
        End Set
        Get
            Return dtVoucherDate
        End Get
    End Property

    Public Property VoucherCode() As String                             ' String(30)
        Set(ByVal value As String)
            ' Trimmed values come back from LoadDataFromDB; assigning the same text with trailing
            ' spaces is a different string and marks the object as edited.
            If strVoucherCode = value Then Exit Property
            strVoucherCode = value
            ChangeObjStatus()
        End Set
        Get
            Return strVoucherCode
        End Get
    End Property

    Public Property VoucherNote() As String                             ' String(200)
        Set(ByVal value As String)
            If strVoucherNote = value Then Exit Property
            strVoucherNote = value
            ChangeObjStatus()
        End Set
        Get
            Return strVoucherNote
        End Get
    End Property

    Public Property OrderBillID() As Integer                              ' Integer         =	-1
        Set(ByVal value As Integer)
            ' -1 is the ClearData default for this key. Setting -1 on a cleared object exits
            ' early, while setting it on a loaded row that held another ID marks the object as
            ' edited.
            If lOrderBillID = value Then Exit Property
            lOrderBillID = value
            ChangeObjStatus()
        End Set
        Get
            Return lOrderBillID
        End Get
    End Property

    Public Property VoucherType() As Integer                              ' Integer         =	0
        Set(ByVal value As Integer)
            If lVoucherType = value Then Exit Property
            lVoucherType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVoucherType
        End Get
    End Property

    Public Property TransFlag() As Integer                                ' Integer         =	0
        Set(ByVal value As Integer)
            If lTransFlag = value Then Exit Property
            lTransFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lTransFlag
        End Get
    End Property

    Public Property TransDate() As Date                                  ' DateTime
        Set(ByVal value As Date)
            If dtTransDate = value Then Exit Property
            dtTransDate = value
            ChangeObjStatus()
        End Set
        Get
            Return dtTransDate
        End Get
    End Property

    Public Property USDExchangRate() As Decimal                           ' Decimal  8         =	0
        Set(ByVal value As Decimal)
            ' Decimal comparison is by value, so setting 1.50 over a stored 1.5 exits early
            ' without marking an edit.
            If cUSDExchangRate = value Then Exit Property
            cUSDExchangRate = value
            ChangeObjStatus()
        End Set
        Get
            Return cUSDExchangRate
        End Get
    End Property

    Public Property VPayFeeAmount() As Decimal                            ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVPayFeeAmount = value Then Exit Property
            cVPayFeeAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVPayFeeAmount
        End Get
    End Property

    Public Property VOverFeeAmount() As Decimal                           ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVOverFeeAmount = value Then Exit Property
            cVOverFeeAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVOverFeeAmount
        End Get
    End Property

    Public Property SubVoucherCode() As String                          ' String(8)
        Set(ByVal value As String)
            If strSubVoucherCode = value Then Exit Property
            strSubVoucherCode = value
            ChangeObjStatus()
        End Set
        Get
            Return strSubVoucherCode
        End Get
    End Property

    Public Property VoucherObjNo() As String                            ' String(30)
        Set(ByVal value As String)
            ' All string properties store the text as given. Quoting for SQL happens later,
            ' through SB_FormatSQLString in the SQL builders.
            If strVoucherObjNo = value Then Exit Property
            strVoucherObjNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strVoucherObjNo
        End Get
    End Property

    Public Property VoucherBankNo() As String                           ' String(30)
        Set(ByVal value As String)
            If strVoucherBankNo = value Then Exit Property
            strVoucherBankNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strVoucherBankNo
        End Get
    End Property

    Public Property VInvoCode() As String                               ' String(8)
        Set(ByVal value As String)
            If strVInvoCode = value Then Exit Property
            strVInvoCode = value
            ChangeObjStatus()
        End Set
        Get
            Return strVInvoCode
        End Get
    End Property

    Public Property VOverCode() As String                               ' String(30)
        Set(ByVal value As String)
            If strVOverCode = value Then Exit Property
            strVOverCode = value
            ChangeObjStatus()
        End Set
        Get
            Return strVOverCode
        End Get
    End Property

    Public Property VPayType() As Integer                                 ' Integer         =	0
        Set(ByVal value As Integer)
            If lVPayType = value Then Exit Property
            lVPayType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVPayType
        End Get
    End Property

    Public Property VCurrType() As Integer                                ' Integer         =	0
        Set(ByVal value As Integer)
            If lVCurrType = value Then Exit Property
            lVCurrType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVCurrType
        End Get
    End Property

    Public Property VCdtDbtType() As Integer                              ' Integer         =	0
        Set(ByVal value As Integer)
            If lVCdtDbtType = value Then Exit Property
            lVCdtDbtType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVCdtDbtType
        End Get
    End Property

    Public Property VOverFlag() As Integer                                ' Integer         =	0
        Set(ByVal value As Integer)
            ' Flag and type columns are plain integers here; any value is accepted and only
            ' inequality with the stored value matters.
            If lVOverFlag = value Then Exit Property
            lVOverFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lVOverFlag
        End Get
    End Property

    Public Property VOverDate() As Date                                  ' DateTime
        Set(ByVal value As Date)
            ' Date properties compare to the tick, so a value that differs from the stored one
            ' only in its time part still counts as a change.
            If dtVOverDate = value Then Exit Property
            dtVOverDate = value
            ChangeObjStatus()
        End Set
        Get
            Return dtVOverDate
        End Get
    End Property

    Public Property VOverPersonNo() As String                           ' String(15)
        Set(ByVal value As String)
            If strVOverPersonNo = value Then Exit Property
            strVOverPersonNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strVOverPersonNo
        End Get
    End Property

    Public Property DepartmentNo() As String                            ' String(30)
        Set(ByVal value As String)
            If strDepartmentNo = value Then Exit Property
            strDepartmentNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strDepartmentNo
        End Get
    End Property

    Public Property VPayMakeAmount() As Decimal                           ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVPayMakeAmount = value Then Exit Property
            cVPayMakeAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVPayMakeAmount
        End Get
    End Property

    Public Property VInitFeeAmount() As Decimal                           ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVInitFeeAmount = value Then Exit Property
            cVInitFeeAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVInitFeeAmount
        End Get
    End Property

    Public Property VBankFeeAmount() As Decimal                           ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVBankFeeAmount = value Then Exit Property
            cVBankFeeAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVBankFeeAmount
        End Get
    End Property

    Public Property VInitCurrType() As Integer                            ' Integer         =	0
        Set(ByVal value As Integer)
            If lVInitCurrType = value Then Exit Property
            lVInitCurrType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVInitCurrType
        End Get
    End Property

    Public Property VoucherStatus() As Integer                            ' Integer         =	0
        Set(ByVal value As Integer)
            ' This is a stored column of the voucher and is separate from ObjStatus; changing it
            ' only marks the object as EDITDATA, like any other column.
            If lVoucherStatus = value Then Exit Property
            lVoucherStatus = value
            ChangeObjStatus()
        End Set
        Get
            Return lVoucherStatus
        End Get
    End Property

    Public Property VPayMakeCreditAmount() As Decimal                     ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVPayMakeCreditAmount = value Then Exit Property
            cVPayMakeCreditAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cVPayMakeCreditAmount
        End Get
    End Property

    Public Property VoucherBizType() As Integer                           ' Integer         =	0
        Set(ByVal value As Integer)
            If lVoucherBizType = value Then Exit Property
            lVoucherBizType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVoucherBizType
        End Get
    End Property

    Public Property VoucherFinType() As Integer                           ' Integer         =	0
        Set(ByVal value As Integer)
            If lVoucherFinType = value Then Exit Property
            lVoucherFinType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVoucherFinType
        End Get
    End Property

    Public Property ExchLostAmount() As Decimal                           ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cExchLostAmount = value Then Exit Property
            cExchLostAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cExchLostAmount
        End Get
    End Property

    Public Property AccountID() As Integer                                ' Integer         =	-1
        Set(ByVal value As Integer)
            ' -1 is the cleared default for this key, and like every integer here it is written
            ' unquoted, so -1 reaches the database as the number -1.
            If lAccountID = value Then Exit Property
            lAccountID = value
            ChangeObjStatus()
        End Set
        Get
            Return lAccountID
        End Get
    End Property

    Public Property PrePayAmount() As Decimal                             ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cPrePayAmount = value Then Exit Property
            cPrePayAmount = value
            ChangeObjStatus()
        End Set
        Get
            Return cPrePayAmount
        End Get
    End Property

    Public Property SectionNo() As String                               ' String(30)
        Set(ByVal value As String)
            If strSectionNo = value Then Exit Property
            strSectionNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strSectionNo
        End Get
    End Property

    Public Property VBalanceType() As Integer                             ' Integer         =	0
        Set(ByVal value As Integer)
            If lVBalanceType = value Then Exit Property
            lVBalanceType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVBalanceType
        End Get
    End Property

    Public Property VBankFeeCurrType() As Integer                         ' Integer         =	0
        Set(ByVal value As Integer)
            If lVBankFeeCurrType = value Then Exit Property
            lVBankFeeCurrType = value
            ChangeObjStatus()
        End Set
        Get
            Return lVBankFeeCurrType
        End Get
    End Property

    Public Property Taxpayment() As Decimal                               ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cTaxpayment = value Then Exit Property
            cTaxpayment = value
            ChangeObjStatus()
        End Set
        Get
            Return cTaxpayment
        End Get
    End Property

    Public Property LastPersonNo() As String                            ' String(15)
        Set(ByVal value As String)
            If strLastPersonNo = value Then Exit Property
            strLastPersonNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strLastPersonNo
        End Get
    End Property

    Public Property LastDate() As Date                                   ' DateTime
        Set(ByVal value As Date)
            ' LastDate is not stamped automatically by SaveToDB; whatever the caller sets here is
            ' what GetUpdateSQL writes.
            If dtLastDate = value Then Exit Property
            dtLastDate = value
            ChangeObjStatus()
        End Set
        Get
            Return dtLastDate
        End Get
    End Property

    Public Property VConfirmFlag() As Integer                             ' Integer         =	0
        Set(ByVal value As Integer)
            ' Confirmation flag, person and date are three independent properties, and each one
            ' marks the object as edited on its own.
            If lVConfirmFlag = value Then Exit Property
            lVConfirmFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lVConfirmFlag
        End Get
    End Property

    Public Property VConfirmPersonNo() As String                        ' String(15)
        Set(ByVal value As String)
            If strVConfirmPersonNo = value Then Exit Property
            strVConfirmPersonNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strVConfirmPersonNo
        End Get
    End Property

    Public Property VConfirmDate() As Date                               ' DateTime
        Set(ByVal value As Date)
            If dtVConfirmDate = value Then Exit Property
            dtVConfirmDate = value
            ChangeObjStatus()
        End Set
        Get
            Return dtVConfirmDate
        End Get
    End Property

    Public Property VInterestRevenue() As Decimal                         ' Decimal  14         =	0
        Set(ByVal value As Decimal)
            If cVInterestRevenue = value Then Exit Property
            cVInterestRevenue = value
            ChangeObjStatus()
        End Set
        Get
            Return cVInterestRevenue
        End Get
    End Property

    Public Property TransPersonNo() As String                           ' String(30)
        Set(ByVal value As String)
            If strTransPersonNo = value Then Exit Property
            strTransPersonNo = value
            ChangeObjStatus()
        End Set
        Get
            Return strTransPersonNo
        End Get
    End Property

    Public Property SourceType() As Integer                               ' Integer         =	0
        Set(ByVal value As Integer)
            ' SourceType is written like the other integer columns; no shown method reads it to
            ' choose a code path.
            If lSourceType = value Then Exit Property
            lSourceType = value
            ChangeObjStatus()
        End Set
        Get
            Return lSourceType
        End Get
    End Property

    Public Property ISFMSFlag() As Integer                                ' Integer
        Set(ByVal value As Integer)
            ' The IS*Flag properties below follow the same compare, store and mark pattern, and
            ' ClearData resets each of them to 0.
            If lISFMSFlag = value Then Exit Property
            lISFMSFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lISFMSFlag
        End Get
    End Property

    Public Property ISTMSFlag() As Integer                                ' Integer
        Set(ByVal value As Integer)
            If lISTMSFlag = value Then Exit Property
            lISTMSFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lISTMSFlag
        End Get
    End Property

    Public Property ISWMSFlag() As Integer                                ' Integer
        Set(ByVal value As Integer)
            If lISWMSFlag = value Then Exit Property
            lISWMSFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lISWMSFlag
        End Get
    End Property

    Public Property ISCMSFlag() As Integer                                ' Integer
        Set(ByVal value As Integer)
            If lISCMSFlag = value Then Exit Property
            lISCMSFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lISCMSFlag
        End Get
    End Property

    Public Property ISFTMSFlag() As Integer                               ' Integer
        Set(ByVal value As Integer)
            If lISFTMSFlag = value Then Exit Property
            lISFTMSFlag = value
            ChangeObjStatus()
        End Set
        Get
            Return lISFTMSFlag
        End Get
    End Property

    Public Property ISOtherFlag1() As Integer                             ' Integer
        Set(ByVal value As Integer)
            If lISOtherFlag1 = value Then Exit Property
            lISOtherFlag1 = value
            ChangeObjStatus()
        End Set
        Get
            Return lISOtherFlag1
        End Get
    End Property

    Public Property ISOtherFlag2() As Integer                             ' Integer
        Set(ByVal value As Integer)
            ' This is the last column in both SQL builders, which is why it is the one written
            ' without a trailing comma.
            If lISOtherFlag2 = value Then Exit Property
            lISOtherFlag2 = value
            ChangeObjStatus()
        End Set
        Get
            Return lISOtherFlag2
        End Get
    End Property

#End Region          ' Property and Field


    ''' <summary>
    ''' Loads the row for lKey, or for the current VoucherID when lKey is omitted, and on success
    ''' leaves the object in EXISTINGDATA with VoucherID set to that key.
    ''' </summary>
    Public Function LoadFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' Any runtime error, such as a failed service call, jumps to LProc_Exit, which wipes the
        ' object and returns False.
        On Error GoTo LProc_Exit
        ' A negative key means use the object's own ID. With VoucherID 42, LoadFromDB() reloads
        ' row 42.
        If lKey < 0 Then
            lKey = lVoucherID
        End If
        ' With both keys negative, for example a cleared object, the function returns its default
        ' False and leaves the fields and ErrorMessage untouched.
        If lKey < 0 Then
            Exit Function
        End If

        ' The result is set to False explicitly before any database work, so every jump to
        ' LProc_Exit below reports failure.
        LoadFromDB = False

        If G_objService.DB_IsConnect Then
            ' LoadDataFromDB fills the fields but leaves the key and status alone; they are set
            ' here only after it reports a row was found.
            If LoadDataFromDB(lKey) = True Then
                ' The key is stored only after a successful read, so a failed load never leaves
                ' the object pointing at a row that was not read.
                lVoucherID = lKey
                LoadFromDB = True
            Else
                GoTo LProc_Exit
            End If
        Else
            ' Sets the no-connection message before jumping to LProc_Exit, which clears the data
            ' and appends any runtime error text.
            strErrorMsg = "没有数据库联结!"
            GoTo LProc_Exit
        End If

        ' EXISTINGDATA is set here, after all fields are assigned, so later setter calls can move
        ' it to EDITDATA.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA
        Exit Function

LProc_Exit:
        ' A failed load wipes all fields and resets VoucherID to -1 and status to NEWDATA, so a
        ' missing key leaves an empty object and not the previous voucher.
        ClearData()
        ' ErrorToString with no argument gives the text of the current Err; when no runtime error
        ' occurred, such as a simple missing row, nothing is added.
        strErrorMsg = strErrorMsg & ErrorToString()
        LoadFromDB = False
    End Function


    ''' <summary>
    ''' Loads a row as a template for a new voucher. On success the fields hold the row's values,
    ''' VoucherID is -1 and the status is NEWDATA.
    ''' </summary>
    Public Function CopyFromDB(Optional ByVal lKey As Integer = -1) As Boolean

        ' A negative key falls back to VoucherID, the same rule as LoadFromDB.
        If lKey < 0 Then lKey = lVoucherID
        ' With no usable key the function returns its default False and the object is not touched.
        If lKey < 0 Then Exit Function

        ' This is a shortcut for when the requested record is already loaded and unchanged. The
        ' fields are reused without a new read; as on the reload path, lVoucherID drops to -1 and
        ' the status turns to NEWDATA, so the next SaveToDB inserts a copy. An EDITDATA object does
        ' not take this path: it is read again and its unsaved edits are lost.
        If lKey = lVoucherID And lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA Then
            lVoucherID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
            CopyFromDB = True
            Exit Function
        End If

        ' Reads the row through LoadFromDB. On failure, LoadFromDB's ClearData has already left
        ' the object empty, NEWDATA and with VoucherID -1.
        CopyFromDB = LoadFromDB(lKey)
        If CopyFromDB = True Then
            ' LoadFromDB has just set VoucherID and EXISTINGDATA, so they are overridden
            ' afterwards here. Doing this before the load would be undone by it.
            lVoucherID = -1
            lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
        End If
    End Function

    ''' <summary>
    ''' Writes the object according to lObjStatus: NEWDATA inserts, EDITDATA updates by VoucherID,
    ''' and EXISTINGDATA succeeds without touching the database.
    ''' </summary>
    Public Function SaveToDB() As Boolean

        ' Runtime errors from the service or the SQL builders go to LProc_Exit, which appends the
        ' error text and returns False.
        On Error GoTo LProc_Exit

        If G_objService.DB_IsConnect = True Then
            Dim strSQL As String
            ' A status other than the three known values, including NONE, is refused below with a
            ' state error.
            Select Case lObjStatus
                Case CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
                    strSQL = GetInsertSQL()
                    ' DB_GetInsertID runs the INSERT and returns the new key, which becomes
                    ' VoucherID straight away, even when it is not positive.
                    lVoucherID = G_objService.DB_GetInsertID(strSQL, False)
                    ' Only a positive ID counts as success. A returned 0 leaves VoucherID at 0 and
                    ' the status at NEWDATA, so the next SaveToDB tries another insert.
                    If lVoucherID > 0 Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA
                        SaveToDB = True
                    Else
                        strErrorMsg = "新增数据错误!"
                        GoTo LProc_Exit
                    End If
                Case CalvoBex.SysConst.SysObjStatusConstants.EDITDATA
                    ' The UPDATE targets the current VoucherID, and writes all columns whatever
                    ' changed.
                    strSQL = GetUpdateSQL()
                    ' The status returns to EXISTINGDATA only when the service reports success; on
                    ' failure it stays EDITDATA, so the same edit can be saved again.
                    If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA
                        SaveToDB = True
                    Else
                        strErrorMsg = "更新数据错误!"
                        GoTo LProc_Exit
                    End If
                ' Nothing has changed since the last load or save, so True is returned without
                ' running any SQL.
                Case CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA
                    SaveToDB = True
                Case Else
                    ' Reached for NONE or any other status, so such an object cannot be saved
                    ' until its status is changed.
                    strErrorMsg = "当前对象状态错误!"
                    GoTo LProc_Exit
            End Select
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LProc_Exit
        End If
        Exit Function
LProc_Exit:
        ' The handler appends ErrorToString to any message set above; the field values are kept,
        ' unlike in LoadFromDB's handler.
        strErrorMsg = strErrorMsg & ErrorToString()
        SaveToDB = False
    End Function

    ''' <summary>
    ''' Deletes the FinVoucher row for lKey, or for the current VoucherID, and on success clears the
    ''' object.
    ''' </summary>
    Public Function Delete(Optional ByVal lKey As Integer = -1) As Boolean

        On Error GoTo LProc_Exit
        ' A negative key falls back to VoucherID, as in LoadFromDB.
        If lKey < 0 Then
            lKey = lVoucherID
        End If
        ' Without a usable key the function returns False with a prompt for an ID, before any
        ' database call.
        If lKey < 0 Then
            Delete = False
            strErrorMsg = "请输入编号!"
            Exit Function
        End If
        ' The row is read first, so a key with no row fails here. The read overwrites the current
        ' fields with the stored values and discards unsaved edits, even if deletion later fails.
        If LoadDataFromDB(lKey) = False Then
            strErrorMsg = "LoadDataFromDB错误!"
            Exit Function
        End If
        ' The connection is checked only after LoadDataFromDB has already used the service.
        If G_objService.DB_IsConnect() Then
            Dim strSQL As String
            ' The key is an Integer, so the WHERE clause receives a plain number.
            strSQL = "Delete From FinVoucher Where VoucherID= " & lKey
            If G_objService.DB_ExecUpdateSQL(strSQL, False) = True Then
                ' NEWDATA is set as soon as the delete succeeds; ClearData below sets it again
                ' together with the other defaults.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
                Delete = True
            Else
                strErrorMsg = "删除数据错误!"
                GoTo LProc_Exit
            End If
            Delete = True
        Else
            strErrorMsg = "没有数据库联结!"
            GoTo LProc_Exit
        End If
        ' Reached only after a successful delete: all fields go back to defaults and VoucherID to
        ' -1, so a later SaveToDB would insert a fresh row.
        ClearData()
        Exit Function
' Failure paths skip ClearData, so the object keeps the values read by LoadDataFromDB.
LProc_Exit:
        strErrorMsg = strErrorMsg & ErrorToString()
        Delete = False
    End Function

    ''' <summary>
    ''' Reads the row for lKey into the fields. It returns True when a row was read, and it never
    ''' changes VoucherID or lObjStatus; the callers set those.
    ''' </summary>
    Private Function LoadDataFromDB(ByVal lKey As Integer) As Boolean

        On Error GoTo LProc_Exit
        Dim rstData As ADODB.Recordset
        ' The key is concatenated as a number into a SELECT of all columns, and the result is an
        ' ADODB Recordset read by column name below.
        rstData = G_objService.DB_ExecSelectSQL("Select * From FinVoucher Where VoucherID= " & lKey, False)
        ' EOF right after the query means no row has that key. This is a normal False result, with
        ' no error text added.
        If rstData.EOF Then
            LoadDataFromDB = False
            ' The recordset is closed on every normal exit path, both here and after the reads.
            rstData.Close()
            Exit Function
        End If
        ' True is set before the reads. If one of them raises, for example a missing column, the
        ' handler changes the result back to False, but fields read so far keep their new values.
        LoadDataFromDB = True

        ' Date columns go through DB_MyDate, string columns through SB_MyTrim, and numeric columns
        ' through SB_MyVal, so the fields receive the service's converted form of each raw value.
        dtMakingDate = G_objService.DB_MyDate(rstData.Fields("MakingDate").Value)
        strMakingPersonNo = G_objService.SB_MyTrim(rstData.Fields("MakingPersonNo").Value)
        dtVoucherDate = G_objService.DB_MyDate(rstData.Fields("VoucherDate").Value)
        strVoucherCode = G_objService.SB_MyTrim(rstData.Fields("VoucherCode").Value)
        strVoucherNote = G_objService.SB_MyTrim(rstData.Fields("VoucherNote").Value)
        ' The SB_MyVal result is assigned to an Integer field, so VB converts it on assignment.
        lOrderBillID = G_objService.SB_MyVal(rstData.Fields("OrderBillID").Value)
        lVoucherType = G_objService.SB_MyVal(rstData.Fields("VoucherType").Value)
        lTransFlag = G_objService.SB_MyVal(rstData.Fields("TransFlag").Value)
        dtTransDate = G_objService.DB_MyDate(rstData.Fields("TransDate").Value)
        ' The same SB_MyVal call feeds the Decimal fields, so the exchange rate and amounts keep
        ' the converted value.
        cUSDExchangRate = G_objService.SB_MyVal(rstData.Fields("USDExchangRate").Value)
        cVPayFeeAmount = G_objService.SB_MyVal(rstData.Fields("VPayFeeAmount").Value)
        cVOverFeeAmount = G_objService.SB_MyVal(rstData.Fields("VOverFeeAmount").Value)
        strSubVoucherCode = G_objService.SB_MyTrim(rstData.Fields("SubVoucherCode").Value)
        strVoucherObjNo = G_objService.SB_MyTrim(rstData.Fields("VoucherObjNo").Value)
        strVoucherBankNo = G_objService.SB_MyTrim(rstData.Fields("VoucherBankNo").Value)
        strVInvoCode = G_objService.SB_MyTrim(rstData.Fields("VInvoCode").Value)
        strVOverCode = G_objService.SB_MyTrim(rstData.Fields("VOverCode").Value)
        lVPayType = G_objService.SB_MyVal(rstData.Fields("VPayType").Value)
        lVCurrType = G_objService.SB_MyVal(rstData.Fields("VCurrType").Value)
        lVCdtDbtType = G_objService.SB_MyVal(rstData.Fields("VCdtDbtType").Value)
        lVOverFlag = G_objService.SB_MyVal(rstData.Fields("VOverFlag").Value)
        dtVOverDate = G_objService.DB_MyDate(rstData.Fields("VOverDate").Value)
        strVOverPersonNo = G_objService.SB_MyTrim(rstData.Fields("VOverPersonNo").Value)
        strDepartmentNo = G_objService.SB_MyTrim(rstData.Fields("DepartmentNo").Value)
        cVPayMakeAmount = G_objService.SB_MyVal(rstData.Fields("VPayMakeAmount").Value)
        cVInitFeeAmount = G_objService.SB_MyVal(rstData.Fields("VInitFeeAmount").Value)
        cVBankFeeAmount = G_objService.SB_MyVal(rstData.Fields("VBankFeeAmount").Value)
        lVInitCurrType = G_objService.SB_MyVal(rstData.Fields("VInitCurrType").Value)
        lVoucherStatus = G_objService.SB_MyVal(rstData.Fields("VoucherStatus").Value)
        cVPayMakeCreditAmount = G_objService.SB_MyVal(rstData.Fields("VPayMakeCreditAmount").Value)
        lVoucherBizType = G_objService.SB_MyVal(rstData.Fields("VoucherBizType").Value)
        lVoucherFinType = G_objService.SB_MyVal(rstData.Fields("VoucherFinType").Value)
        cExchLostAmount = G_objService.SB_MyVal(rstData.Fields("ExchLostAmount").Value)
        lAccountID = G_objService.SB_MyVal(rstData.Fields("AccountID").Value)
        cPrePayAmount = G_objService.SB_MyVal(rstData.Fields("PrePayAmount").Value)
        strSectionNo = G_objService.SB_MyTrim(rstData.Fields("SectionNo").Value)
        lVBalanceType = G_objService.SB_MyVal(rstData.Fields("VBalanceType").Value)
        lVBankFeeCurrType = G_objService.SB_MyVal(rstData.Fields("VBankFeeCurrType").Value)
        cTaxpayment = G_objService.SB_MyVal(rstData.Fields("Taxpayment").Value)
        strLastPersonNo = G_objService.SB_MyTrim(rstData.Fields("LastPersonNo").Value)
        dtLastDate = G_objService.DB_MyDate(rstData.Fields("LastDate").Value)
        lVConfirmFlag = G_objService.SB_MyVal(rstData.Fields("VConfirmFlag").Value)
        strVConfirmPersonNo = G_objService.SB_MyTrim(rstData.Fields("VConfirmPersonNo").Value)
        dtVConfirmDate = G_objService.DB_MyDate(rstData.Fields("VConfirmDate").Value)
        cVInterestRevenue = G_objService.SB_MyVal(rstData.Fields("VInterestRevenue").Value)
        strTransPersonNo = G_objService.SB_MyTrim(rstData.Fields("TransPersonNo").Value)
        lSourceType = G_objService.SB_MyVal(rstData.Fields("SourceType").Value)
        lISFMSFlag = G_objService.SB_MyVal(rstData.Fields("ISFMSFlag").Value)
        lISTMSFlag = G_objService.SB_MyVal(rstData.Fields("ISTMSFlag").Value)
        lISWMSFlag = G_objService.SB_MyVal(rstData.Fields("ISWMSFlag").Value)
        lISCMSFlag = G_objService.SB_MyVal(rstData.Fields("ISCMSFlag").Value)
        lISFTMSFlag = G_objService.SB_MyVal(rstData.Fields("ISFTMSFlag").Value)
        lISOtherFlag1 = G_objService.SB_MyVal(rstData.Fields("ISOtherFlag1").Value)
        ' The column names read here match the ones GetUpdateSQL and GetInsertSQL write, so a
        ' renamed column has to be changed in all three methods.
        lISOtherFlag2 = G_objService.SB_MyVal(rstData.Fields("ISOtherFlag2").Value)

        ' The recordset is closed only after all fields are copied.
        rstData.Close()
        Exit Function
LProc_Exit:
        strErrorMsg = strErrorMsg & ErrorToString()
        ' The recordset is closed only when it exists and is still open, so an error raised before
        ' the query returned, or after a close, does not cause a second failure in the handler.
        If Not rstData Is Nothing AndAlso rstData.State <> ADODB.ObjectStateEnum.adStateClosed Then rstData.Close()
        LoadDataFromDB = False
    End Function

    ''' <summary>
    ''' Builds a single UPDATE that sets every column from the fields and selects the row by
    ''' VoucherID; it does not run it.
    ''' </summary>
    Public Function GetUpdateSQL() As String

        'update

        Dim strSQL As String
        ' All columns are written, not only changed ones, so another writer's changes to the same
        ' row are overwritten with this object's values.
        strSQL = "Update FinVoucher Set "
        ' Dates are quoted in yyyy-MM-dd HH:mm:ss form; the cleared default becomes '1900-01-01
        ' 00:00:00'.
        strSQL = strSQL & "MakingDate ='" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        ' Strings pass through the service's SB_FormatSQLString before being wrapped in single
        ' quotes.
        strSQL = strSQL & "MakingPersonNo ='" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "VoucherDate ='" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VoucherCode ='" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"
        strSQL = strSQL & "VoucherNote ='" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"
        ' Integer and Decimal fields are concatenated without quotes, so -1 is written as
        ' OrderBillID =-1.
        strSQL = strSQL & "OrderBillID =" & lOrderBillID & ","
        strSQL = strSQL & "VoucherType =" & lVoucherType & ","
        strSQL = strSQL & "TransFlag =" & lTransFlag & ","
        strSQL = strSQL & "TransDate ='" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "USDExchangRate =" & cUSDExchangRate & ","
        strSQL = strSQL & "VPayFeeAmount =" & cVPayFeeAmount & ","
        strSQL = strSQL & "VOverFeeAmount =" & cVOverFeeAmount & ","
        strSQL = strSQL & "SubVoucherCode ='" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"
        strSQL = strSQL & "VoucherObjNo ='" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"
        strSQL = strSQL & "VoucherBankNo ='" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"
        strSQL = strSQL & "VInvoCode ='" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"
        strSQL = strSQL & "VOverCode ='" & G_objService.SB_FormatSQLString(strVOverCode) & "',"
        strSQL = strSQL & "VPayType =" & lVPayType & ","
        strSQL = strSQL & "VCurrType =" & lVCurrType & ","
        strSQL = strSQL & "VCdtDbtType =" & lVCdtDbtType & ","
        strSQL = strSQL & "VOverFlag =" & lVOverFlag & ","
        strSQL = strSQL & "VOverDate ='" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VOverPersonNo ='" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"
        strSQL = strSQL & "DepartmentNo ='" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & "VPayMakeAmount =" & cVPayMakeAmount & ","
        strSQL = strSQL & "VInitFeeAmount =" & cVInitFeeAmount & ","
        strSQL = strSQL & "VBankFeeAmount =" & cVBankFeeAmount & ","
        strSQL = strSQL & "VInitCurrType =" & lVInitCurrType & ","
        strSQL = strSQL & "VoucherStatus =" & lVoucherStatus & ","
        strSQL = strSQL & "VPayMakeCreditAmount =" & cVPayMakeCreditAmount & ","
        strSQL = strSQL & "VoucherBizType =" & lVoucherBizType & ","
        strSQL = strSQL & "VoucherFinType =" & lVoucherFinType & ","
        strSQL = strSQL & "ExchLostAmount =" & cExchLostAmount & ","
        strSQL = strSQL & "AccountID =" & lAccountID & ","
        strSQL = strSQL & "PrePayAmount =" & cPrePayAmount & ","
        strSQL = strSQL & "SectionNo ='" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & "VBalanceType =" & lVBalanceType & ","
        strSQL = strSQL & "VBankFeeCurrType =" & lVBankFeeCurrType & ","
        strSQL = strSQL & "Taxpayment =" & cTaxpayment & ","
        strSQL = strSQL & "LastPersonNo ='" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "LastDate ='" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VConfirmFlag =" & lVConfirmFlag & ","
        strSQL = strSQL & "VConfirmPersonNo ='" & G_objService.SB_FormatSQLString(strVConfirmPersonNo) & "',"
        strSQL = strSQL & "VConfirmDate ='" & Format(dtVConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "VInterestRevenue =" & cVInterestRevenue & ","
        strSQL = strSQL & "TransPersonNo ='" & G_objService.SB_FormatSQLString(strTransPersonNo) & "',"
        strSQL = strSQL & "SourceType =" & lSourceType & ","
        strSQL = strSQL & "ISFMSFlag=" & lISFMSFlag & ","
        strSQL = strSQL & "ISTMSFlag=" & lISTMSFlag & ","
        strSQL = strSQL & "ISWMSFlag=" & lISWMSFlag & ","
        strSQL = strSQL & "ISCMSFlag=" & lISCMSFlag & ","
        strSQL = strSQL & "ISFTMSFlag=" & lISFTMSFlag & ","
        strSQL = strSQL & "ISOtherFlag1=" & lISOtherFlag1 & ","
        ' The last assignment has no trailing comma, so the WHERE clause follows directly.
        strSQL = strSQL & "ISOtherFlag2=" & lISOtherFlag2 & ""
        ' The key is the current VoucherID. SaveToDB uses this only for EDITDATA objects, which
        ' got their ID from a load or an insert.
        strSQL = strSQL & " Where VoucherID =" & lVoucherID
        GetUpdateSQL = strSQL
    End Function

    ''' <summary>
    ''' Builds the INSERT for all columns except VoucherID; SaveToDB sends it through DB_GetInsertID
    ''' and takes the key it returns.
    ''' </summary>
    Public Function GetInsertSQL() As String
        Dim strSQL As String
        ' The column list and the Values list are built in the same order, so each position must
        ' match; adding a column means adding it at the same place in both lists.
        strSQL = "Insert Into FinVoucher ("
        strSQL = strSQL & "MakingDate,"
        strSQL = strSQL & "MakingPersonNo,"
        strSQL = strSQL & "VoucherDate,"
        strSQL = strSQL & "VoucherCode,"
        strSQL = strSQL & "VoucherNote,"
        strSQL = strSQL & "OrderBillID,"
        strSQL = strSQL & "VoucherType,"
        strSQL = strSQL & "TransFlag,"
        strSQL = strSQL & "TransDate,"
        strSQL = strSQL & "USDExchangRate,"
        strSQL = strSQL & "VPayFeeAmount,"
        strSQL = strSQL & "VOverFeeAmount,"
        strSQL = strSQL & "SubVoucherCode,"
        strSQL = strSQL & "VoucherObjNo,"
        strSQL = strSQL & "VoucherBankNo,"
        strSQL = strSQL & "VInvoCode,"
        strSQL = strSQL & "VOverCode,"
        strSQL = strSQL & "VPayType,"
        strSQL = strSQL & "VCurrType,"
        strSQL = strSQL & "VCdtDbtType,"
        strSQL = strSQL & "VOverFlag,"
        strSQL = strSQL & "VOverDate,"
        strSQL = strSQL & "VOverPersonNo,"
        strSQL = strSQL & "DepartmentNo,"
        strSQL = strSQL & "VPayMakeAmount,"
        strSQL = strSQL & "VInitFeeAmount,"
        strSQL = strSQL & "VBankFeeAmount,"
        strSQL = strSQL & "VInitCurrType,"
        strSQL = strSQL & "VoucherStatus,"
        strSQL = strSQL & "VPayMakeCreditAmount,"
        strSQL = strSQL & "VoucherBizType,"
        strSQL = strSQL & "VoucherFinType,"
        strSQL = strSQL & "ExchLostAmount,"
        strSQL = strSQL & "AccountID,"
        strSQL = strSQL & "PrePayAmount,"
        strSQL = strSQL & "SectionNo,"
        strSQL = strSQL & "VBalanceType,"
        strSQL = strSQL & "VBankFeeCurrType,"
        strSQL = strSQL & "Taxpayment,"
        strSQL = strSQL & "LastPersonNo,"
        strSQL = strSQL & "LastDate,"
        strSQL = strSQL & "VConfirmFlag,"
        strSQL = strSQL & "VConfirmPersonNo,"
        strSQL = strSQL & "VConfirmDate,"
        strSQL = strSQL & "VInterestRevenue,"
        strSQL = strSQL & "TransPersonNo,"
        strSQL = strSQL & "SourceType,"
        strSQL = strSQL & "ISFMSFlag,"
        strSQL = strSQL & "ISTMSFlag,"
        strSQL = strSQL & "ISWMSFlag,"
        strSQL = strSQL & "ISCMSFlag,"
        strSQL = strSQL & "ISFTMSFlag,"
        strSQL = strSQL & "ISOtherFlag1,"
        strSQL = strSQL & "ISOtherFlag2"
        ' The value list starts here, and each value is formatted exactly as in GetUpdateSQL.
        strSQL = strSQL & ") Values("
        ' Dates use the same quoted yyyy-MM-dd HH:mm:ss text as the UPDATE, so a cleared date is
        ' inserted as 1900-01-01 00:00:00.
        strSQL = strSQL & "'" & Format(dtMakingDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strMakingPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtVoucherDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherNote) & "',"
        ' Numbers go in unquoted, so a cleared OrderBillID inserts -1 and a cleared AccountID also
        ' inserts -1.
        strSQL = strSQL & lOrderBillID & ","
        strSQL = strSQL & lVoucherType & ","
        strSQL = strSQL & lTransFlag & ","
        strSQL = strSQL & "'" & Format(dtTransDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cUSDExchangRate & ","
        strSQL = strSQL & cVPayFeeAmount & ","
        strSQL = strSQL & cVOverFeeAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSubVoucherCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherObjNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVoucherBankNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVInvoCode) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverCode) & "',"
        strSQL = strSQL & lVPayType & ","
        strSQL = strSQL & lVCurrType & ","
        strSQL = strSQL & lVCdtDbtType & ","
        strSQL = strSQL & lVOverFlag & ","
        strSQL = strSQL & "'" & Format(dtVOverDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVOverPersonNo) & "',"
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strDepartmentNo) & "',"
        strSQL = strSQL & cVPayMakeAmount & ","
        strSQL = strSQL & cVInitFeeAmount & ","
        strSQL = strSQL & cVBankFeeAmount & ","
        strSQL = strSQL & lVInitCurrType & ","
        strSQL = strSQL & lVoucherStatus & ","
        strSQL = strSQL & cVPayMakeCreditAmount & ","
        strSQL = strSQL & lVoucherBizType & ","
        strSQL = strSQL & lVoucherFinType & ","
        strSQL = strSQL & cExchLostAmount & ","
        strSQL = strSQL & lAccountID & ","
        strSQL = strSQL & cPrePayAmount & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strSectionNo) & "',"
        strSQL = strSQL & lVBalanceType & ","
        strSQL = strSQL & lVBankFeeCurrType & ","
        strSQL = strSQL & cTaxpayment & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strLastPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtLastDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & lVConfirmFlag & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strVConfirmPersonNo) & "',"
        strSQL = strSQL & "'" & Format(dtVConfirmDate, "yyyy-MM-dd HH:mm:ss") & "',"
        strSQL = strSQL & cVInterestRevenue & ","
        strSQL = strSQL & "'" & G_objService.SB_FormatSQLString(strTransPersonNo) & "',"
        strSQL = strSQL & lSourceType & ","
        strSQL = strSQL & lISFMSFlag & ","
        strSQL = strSQL & lISTMSFlag & ","
        strSQL = strSQL & lISWMSFlag & ","
        strSQL = strSQL & lISCMSFlag & ","
        strSQL = strSQL & lISFTMSFlag & ","
        strSQL = strSQL & lISOtherFlag1 & ","
        ' The last value has no comma, matching the last name in the column list.
        strSQL = strSQL & lISOtherFlag2 & ""
        strSQL = strSQL & ")"
        GetInsertSQL = strSQL
    End Function


    ''' <summary>
    ''' Resets every field to its default, sets VoucherID to -1 and the status to NEWDATA. It is
    ''' used by the constructor, by a failed load and after a delete.
    ''' </summary>
    Public Sub ClearData(Optional ByVal bCopy As Boolean = False)

        ' Fields are assigned directly, not through the properties, so ChangeObjStatus is not
        ' called and NEWDATA holds.
        lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
        ' -1 is the key value that LoadFromDB, CopyFromDB and Delete treat as having no ID.
        lVoucherID = -1
        ' Dates default to 1900-01-01, which the SQL builders write as '1900-01-01 00:00:00'
        ' instead of leaving the column empty.
        dtMakingDate = CDate("1900-01-01")
        strMakingPersonNo = ""
        dtVoucherDate = CDate("1900-01-01")
        strVoucherCode = ""
        strVoucherNote = ""
        ' The two ID-like columns, OrderBillID and AccountID, default to -1, and the other
        ' integers and amounts default to 0.
        lOrderBillID = -1
        lVoucherType = 0
        lTransFlag = 0
        dtTransDate = CDate("1900-01-01")
        cUSDExchangRate = 0
        cVPayFeeAmount = 0
        cVOverFeeAmount = 0
        strSubVoucherCode = ""
        strVoucherObjNo = ""
        strVoucherBankNo = ""
        strVInvoCode = ""
        strVOverCode = ""
        lVPayType = 0
        lVCurrType = 0
        lVCdtDbtType = 0
        lVOverFlag = 0
        dtVOverDate = CDate("1900-01-01")
        strVOverPersonNo = ""
        strDepartmentNo = ""
        cVPayMakeAmount = 0
        cVInitFeeAmount = 0
        cVBankFeeAmount = 0
        lVInitCurrType = 0
        lVoucherStatus = 0
        cVPayMakeCreditAmount = 0
        lVoucherBizType = 0
        lVoucherFinType = 0
        cExchLostAmount = 0
        lAccountID = -1
        cPrePayAmount = 0
        strSectionNo = ""
        lVBalanceType = 0
        lVBankFeeCurrType = 0
        cTaxpayment = 0
        strLastPersonNo = ""
        dtLastDate = CDate("1900-01-01")
        lVConfirmFlag = 0
        strVConfirmPersonNo = ""
        dtVConfirmDate = CDate("1900-01-01")
        cVInterestRevenue = 0
        strTransPersonNo = ""
        lSourceType = 0
        lISFMSFlag = 0
        lISTMSFlag = 0
        lISWMSFlag = 0
        lISCMSFlag = 0
        lISFTMSFlag = 0
        lISOtherFlag1 = 0
        lISOtherFlag2 = 0
    End Sub

    ''' <summary>
    ''' Called only from the constructor, it delegates to ClearData, so new and cleared objects
    ''' start from the same defaults.
    ''' </summary>
    Private Sub SetDefaultNew()
        ClearData()
    End Sub

    ''' <summary>
    ''' Called by every column setter after a real change. Only EXISTINGDATA moves, to EDITDATA; the
    ''' other states are left as they are.
    ''' </summary>
    Private Sub ChangeObjStatus()
        Select Case lObjStatus
            ' A new object stays NEWDATA through edits, so SaveToDB still inserts it rather than
            ' running an UPDATE with VoucherID -1.
            Case CalvoBex.SysConst.SysObjStatusConstants.NEWDATA
                'keep newdata status
            Case CalvoBex.SysConst.SysObjStatusConstants.EDITDATA
                'keep editdata status
            Case CalvoBex.SysConst.SysObjStatusConstants.EXISTINGDATA
                ' This is the step that makes SaveToDB issue an UPDATE; without it, edits to a
                ' loaded voucher would be skipped as already saved.
                lObjStatus = CalvoBex.SysConst.SysObjStatusConstants.EDITDATA
            ' A NONE object stays NONE after edits, and SaveToDB then rejects it with the state
            ' error until ObjStatus is set explicitly.
            Case CalvoBex.SysConst.SysObjStatusConstants.NONE
                'do nothing
        End Select
    End Sub

End Class
